/* Stand-in for pelrarix_ocr.dll, the OCR engine's licence library, of which 004 PelveMex calls
 * only ocrGetMaxNumInstances: the number of runners the licence allows. No licence exists here,
 * so it allows none and the manager refuses every runner start (ERROR_MAX_INSTANCES). */
int ocrGetMaxNumInstances(void)
{
    return 0;
}
