/*
 * Declares, for .NET callers, the dispatch interface of an existing COM control whose members
 * start and stop image capture, read and set sensor and image settings, handle on-camera image
 * memory, and read or write I/O, flash, timeout and I2C values. None of this code runs by itself:
 * the runtime sends every call through IDispatch::Invoke to the COM object and picks the target by
 * its DispId, not by its position in this file. Results come back as return values or through ref
 * parameters that the control fills. Most members return an int, and the object-returning members
 * hand back VARIANT contents that callers must cast.
 */
namespace uEyeCamLib {
    using System.Runtime.InteropServices;


    /// <summary>
    /// ComImport marks the interface as defined by the COM server, so the Guid must equal the IID
    /// the control exposes. Casting a COM object to this type queries for that IID and throws
    /// InvalidCastException if the object does not support it; InterfaceIsIDispatch makes all calls
    /// late-bound through IDispatch.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("F41BAB2D-7F06-4865-8CFD-DF8DD0467115")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface _DuEyeCam {

        /// <summary>
        /// The value -552 is the standard OLE DISPID_ABOUTBOX id, which is why it lies outside the
        /// positive range used by every other member.
        /// </summary>
        [DispId(-552)]
        void AboutBox();

        /// <summary>
        /// If Invoke itself fails, the runtime raises a COMException. An int the control returns is
        /// passed back to the caller as is; nothing in this interface checks it or turns it into an
        /// exception.
        /// </summary>
        [DispId(13)]
        int InitCamera(int id);

        [DispId(14)]
        void ExitCamera();

        [DispId(15)]
        int FreezeImage(int timeout);

        [DispId(16)]
        int StartLiveVideo(int nMode);

        [DispId(17)]
        int StopLiveVideo(int nWait);

        [DispId(18)]
        int GetRenderMode();

        [DispId(19)]
        int SetRenderMode(int nMode);

        [DispId(20)]
        int GetColorMode();

        [DispId(21)]
        int SetColorMode(int nMode);

        [DispId(22)]
        int GetBrightness();

        [DispId(23)]
        int SetBrightness(int nBrightness);

        [DispId(24)]
        int GetContrast();

        [DispId(25)]
        int SetContrast(int nContrast);

        [DispId(26)]
        int GetGamma();

        [DispId(27)]
        int SetGamma(int nGamma);

        [DispId(28)]
        int GetMasterGain();
    
        [DispId(29)]
        int GetRedGain();
    
        [DispId(30)]
        int GetGreenGain();
    
        [DispId(31)]
        int GetBlueGain();
    
        [DispId(32)]
        int SetHardwareGain(int nMaster, int nRed, int nGreen, int nBlue);
    
        /// <summary>
        /// Each ref parameter travels as a by-reference VARIANT, so the caller's variables receive
        /// what the control writes. C# requires those variables to be definitely assigned before
        /// the call, even when only the returned values are of interest.
        /// </summary>
        [DispId(33)]
        int GetImagePosition(ref int xPos, ref int yPos);
    
        [DispId(34)]
        int SetImagePosition(int xPos, int yPos);
    
        [DispId(35)]
        int GetImageSize(ref int nWidth, ref int nHeight);

        [DispId(36)]
        int SetImageSize(int nWidth, int nHeight);

        /// <summary>
        /// This member's DispId of 120 sits between 35 and 37. Because binding is by id, reordering
        /// members here changes nothing, and gaps in the numbering such as 90 to 92 or 107 are
        /// allowed.
        /// </summary>
        [DispId(120)]
        int SetImageAOI(int lPosX, int lPosY, int lWidth, int lHeight);
    
        [DispId(37)]
        int GetRopEffect();
    
        [DispId(38)]
        int SetRopEffect(int nEffect, int nParam);
    
        [DispId(39)]
        int GetExternalTrigger();
    
        [DispId(40)]
        int SetExternalTrigger(int nMode);
    
        [DispId(41)]
        int GetWhiteBalance();
    
        [DispId(42)]
        int SetWhiteBalance(int nMode);
    
        [DispId(43)]
        int GetWhiteBalanceMultipliers(ref double nRed, ref double nGreen, ref double nBlue);
    
        [DispId(44)]
        int SetWhiteBalanceMultipliers(double nRed, double nGreen, double nBlue);

        /// <summary>
        /// The control returns a BSTR, and the runtime converts it to a managed string, so callers
        /// receive an ordinary System.String.
        /// </summary>
        [DispId(45)]
        string ReadEEProm();
    
        [DispId(46)]
        int WriteEEProm(string pcString);
    
        [DispId(47)]
        int SaveImage(string strFileName);
    
        [DispId(48)]
        int GetError();

        [DispId(49)]
        string GetErrorText();

        [DispId(50)]
        int IsErrorReportEnabled();

        [DispId(51)]
        int SetErrorReport(int nMode);
    
        [DispId(52)]
        int GetPixelClock();
    
        [DispId(53)]
        int SetPixelClock(int nMhz);
    
        /// <summary>
        /// Frame rate, exposure and their setters use double both ways, so fractional values pass
        /// through without rounding to int.
        /// </summary>
        [DispId(54)]
        double GetFrameRate();
    
        [DispId(55)]
        double SetFrameRate(double dFps);
    
        [DispId(56)]
        double GetExposureTime();
    
        [DispId(57)]
        double SetExposureTime(double dExp);
    
        [DispId(58)]
        int GetEdgeEnhancement();
    
        [DispId(59)]
        int SetEdgeEnhancement(int nEnable);
    
        [DispId(60)]
        int GetColorCorrection();
    
        [DispId(61)]
        int SetColorCorrection(int nMode);
    
        [DispId(62)]
        int IsColorCorrectionEnabled();
    
        [DispId(63)]
        int GetBlOffset();
    
        [DispId(64)]
        int SetBlCompensation(int nEnable, int nOffset);
    
        [DispId(65)]
        int IsBlCompensationEnabled();
    
        [DispId(66)]
        int GetBadPixelCorrection();
    
        [DispId(67)]
        int GetBadPixelThreshold();
    
        [DispId(68)]
        int SetBadPixelCorrection(int nEnable, int nTreshold);
    
        [DispId(69)]
        int IsHardwareBPCEnabled();
    
        [DispId(70)]
        int IsSoftwareBPCEnabled();
    
        [DispId(71)]
        int LoadBPCTable(string FILE);
    
        /// <summary>
        /// ComAliasName only records that the type library calls this value stdole.OLE_HANDLE. It
        /// does not change marshalling, so the handle reaches C# as a plain 32-bit int.
        /// </summary>
        [DispId(72)]
        [return: ComAliasNameAttribute("stdole.OLE_HANDLE")]
        int GetDC();
    
        /// <summary>
        /// The parameter carries the same OLE_HANDLE alias as GetDC's return, so a value read from
        /// GetDC can be passed back here unchanged.
        /// </summary>
        [DispId(73)]
        int ReleaseDC([ComAliasNameAttribute("stdole.OLE_HANDLE")] int hDC);
    
        /// <summary>
        /// UnmanagedType.Struct on an object return means the control hands back a VARIANT. The
        /// runtime converts it to whatever managed type matches its contents, so callers must test
        /// or cast the result before use.
        /// </summary>
        [DispId(74)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object GetImageMem();
    
        [DispId(75)]
        int InquireImageMem(ref int nWidth, ref int nHeight, ref int nBits, ref int nPitch);

        [DispId(76)]
        int PropertyDialog();
    
        [DispId(77)]
        int HasVideoStarted();
    
        [DispId(78)]
        int IsVideoFinish();
    
        [DispId(79)]
        int GetDLLVersion();
    
        [DispId(80)]
        int GetControlVersion();
    
        [DispId(81)]
        int GetOSVersion();
    
        [DispId(82)]
        int GetCameraType();
    
        [DispId(83)]
        int GetSensorType();
    
        [DispId(84)]
        string GetSerialNumber();
    
        [DispId(85)]
        string GetCameraVersion();
    
        [DispId(86)]
        int GetCameraStatus(int nInfo);
    
        [DispId(87)]
        int GetCameraID();
    
        [DispId(88)]
        double GetFramesPerSecond();
    
        [DispId(89)]
        int EnableEvent(int nWhich, int bEnable);

        [DispId(93)]
        int SetFlashStrobe(int nMode);
    
        [DispId(94)]
        int SetSubSampling(int nMode);
    
        [DispId(95)]
        int GetSubSampling();

        [DispId(96)]
        int SetMemoryMode(int nCount, int nDelay);

        [DispId(97)]
        int GetLastMemorySequence();

        [DispId(98)]
        int GetNumberOfMemoryImages(int nSeqID);

        [DispId(99)]
        int TransferImage(int nMemID, int nSeqID, int nImgNr);

        [DispId(100)]
        int TransferMemorySequence(int nSeqID, int nStartNr, int nCount, int nSeqPos);

        /// <summary>
        /// The Is... members at DispIds 50, 62, 65, 69 and 70 return int. This one, like
        /// ReadTriggerPort and IsIFArbitraryAOISupported, is declared bool, so the caller gets true
        /// or false instead of a raw number.
        /// </summary>
        [DispId(101)]
        bool IsMemoryBoardConnected();

        [DispId(102)]
        int ForceTrigger();

        [DispId(103)]
        int GetFlashStrobe();

        [DispId(104)]
        int MemoryFreezeImage(int timeout);

        [DispId(105)]
        void UpdateDisplay();

        [DispId(106)]
        int GetNumberOfCameras();

        [DispId(108)]
        int GetImageWidth();

        [DispId(109)]
        int GetImageHeight();

        [DispId(110)]
        string GetSensorName();

        [DispId(111)]
        int SetCameraId(int lid);

        [DispId(112)]
        int SetFlashDelay(int ulDelay);

        [DispId(113)]
        int GetFlashDelay();

        [DispId(114)]
        int SetFlashDuration(int ulDuration);

        [DispId(115)]
        int GetFlashDuration();

        [DispId(116)]
        int SetGlobalFlashDelays();

        [DispId(117)]
        bool ReadTriggerPort();

        [DispId(118)]
        int GetBinning();

        [DispId(119)]
        int SetBinning(int lMode);

        [DispId(121)]
        int StealVideo(int lWait);

        [DispId(127)]
        int LoadParameters(string strFileName);

        [DispId(128)]
        int SaveParameters(string strFileName);

        [DispId(133)]
        int CopyImage(int pBuffer, int lSize);

        [DispId(134)]
        int SetAllocatedImageMem(int pBuffer, int lSize);

        [DispId(139)]
        int SetAutoBrightAOI(int lPosX, int lPosY, int lWidth, int lHeight);

        [DispId(140)]
        int SetAutoWBAOI(int lPosX, int lPosY, int lWidth, int lHeight);

        [DispId(150)]
        int GetAutoBrightAOI(ref int plPosX, ref int plPosY, ref int plWidth, ref int plHeight);

        [DispId(151)]
        int GetAutoWBAOI(ref int plPosX, ref int plPosY, ref int plWidth, ref int plHeight);

        [DispId(165)]
        int GetSaturationU();

        [DispId(166)]
        int GetSaturationV();

        [DispId(167)]
        int SetSaturation(int lChromU, int ChromV);

        [DispId(168)]
        int SetViewWindow([ComAliasNameAttribute("stdole.OLE_HANDLE")] int WindowHandle);

        [DispId(169)]
        int SaveImageEx(string strFileName, int fileFormat, int Param);

        [DispId(171)]
        int GetDuration(int nMode, ref int pnTime);

        [DispId(173)]
        int DirectRenderer(int nMode, ref byte pParam, int SizeOfParam);

        [DispId(174)]
        int GetUsedBandwidth();

        [DispId(176)]
        int ClearDirect3DOverlay();

        [DispId(178)]
        int ReadI2C(int nDeviceAddr, int nRegisterAddr, ref byte pbDATA, int nLen);

        /// <summary>
        /// Mode and NumberOfEntries are uint, so C# code cannot pass a negative int here without an
        /// explicit cast. The three colour arguments are single doubles passed by reference.
        /// </summary>
        [DispId(179)]
        int GetCameraLUT(uint Mode, uint NumberOfEntries, ref double pRed_Grey, ref double pGreen, ref double pBlue);

        [DispId(180)]
        int GetColorConverter(int ColorMode, ref int pCurrentConvertMode, ref int pDefaultConvertMode, ref int pSupportedConvertModes);

        [DispId(181)]
        int GetSupportedTestImages(ref int SupportedTestImages);

        [DispId(182)]
        int EnableHdr(int Enable);

        [DispId(183)]
        int GetComportNumber(ref uint pComportNumber);

        [DispId(184)]
        int GetHdrMode(ref int Mode);

        [DispId(185)]
        int GetImageHistogram(int ColorMode, ref uint pHistoMem);

        [DispId(186)]
        int ResetCaptureErrorInfo();

        [DispId(187)]
        int SetAOI(int type, ref int pXPos, ref int pYPos, ref int pWidth, ref int pHeight);

        /// <summary>
        /// SetCameraLUT has the same parameter shapes as GetCameraLUT, so one set of variables can
        /// be used for both calls.
        /// </summary>
        [DispId(188)]
        int SetCameraLUT(uint Mode, uint NumberOfEntries, ref double pRed_Grey, ref double pGreen, ref double pBlue);

        [DispId(189)]
        int SetColorConverter(int ColorMode, int ConvertMode);

        [DispId(190)]
        int SetGlobalShutter(int Mode);

        [DispId(191)]
        int SetLED(int nValue);

        [DispId(192)]
        int SetOptimalCameraTiming(int Mode, int Timeout_, ref int pMaxPxlClk, ref double pMaxFrameRate);

        [DispId(193)]
        int SetSensorTestImage(int TestImage, int Param);

        /// <summary>
        /// SetTimeout and GetTimeout both take the mode as uint. GetTimeout returns the value
        /// through a ref uint rather than as its int result.
        /// </summary>
        [DispId(194)]
        int SetTimeout(uint nMode, uint timeout);

        [DispId(195)]
        int WriteI2C(int nDeviceAddr, int nRegisterAddr, ref byte pbDATA, int nLen);

        [DispId(196)]
        int GetTestImageValueRange(int TestImage, ref int TestImageValueMin, ref int TestImageValueMax);

        [DispId(197)]
        int GetTimeout(uint nMode, ref uint pTimeout);
   
        [DispId(198)]
        int GetColorDepth(ref int pnCol, ref int pnColMode);
   
        [DispId(199)]
        int SetIO(int nIO);
   
        [DispId(200)]
        int GetIO();
   
        [DispId(201)]
        int SetIOMask(int nIOMask);
        
        [DispId(202)]
        int GetIOMask();

        [DispId(204)]
        int ResetToDefault();

        [DispId(205)]
        int GetBusSpeed();
 
        /// <summary>
        /// The knee-point data comes back as a VARIANT-backed object, like GetImageMem, so its
        /// managed type depends on what the control stores in it.
        /// </summary>
        [DispId(207)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object GetHdrKneepoints();

        /// <summary>
        /// This call gives back two results: an object converted from a VARIANT, and an unsigned
        /// count written into the caller's ref uint.
        /// </summary>
        [DispId(208)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object GetCaptureErrorInfo(ref uint dwCapErrCnt_Total);
   
        /// <summary>
        /// The exposure, pixel-clock and frame-time range queries each fill three ref values in a
        /// single call. Callers should read them after the call, not from the return value.
        /// </summary>
        [DispId(210)]
        int GetExposureTimeRange(ref double minExp, ref double maxExp, ref double intervall);
  
        [DispId(211)]
        int GetPixelClockRange(ref int nMin, ref int nMax, ref int nDefault);
   
        [DispId(212)]
        int GetFrameTimeRange(ref double minFps, ref double maxFps, ref double intervall);
   
        [DispId(213)]
        int GetAutoSensorGainCapabilities();

        [DispId(214)]
        int GetAutoSensorGainDefault();
  
        [DispId(217)]
        int GetAutoSensorShutterCapabilities();
  
        [DispId(218)]
        int GetAutoSensorShutterDefault();
   
        [DispId(223)]
        bool IsIFArbitraryAOISupported();
   
        /// <summary>
        /// The list comes back as a VARIANT-backed object, while the count from GetIFNumberFormats
        /// comes back separately as an int.
        /// </summary>
        [DispId(225)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object GetIFFormatList();
   
        [DispId(226)]
        int GetIFNumberFormats();
   
        [DispId(229)]
        int GetFDTMaxNumFaces();
   
        [DispId(230)]
        int GetFDTNumberFaces();
   
        /// <summary>
        /// The face list is returned as an object converted from a VARIANT, and the counts come
        /// from GetFDTMaxNumFaces and GetFDTNumberFaces. Callers cast the list themselves.
        /// </summary>
        [DispId(231)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object GetFDTFaceList();

        /// <summary>
        /// The minimum, maximum and increment arrive through three ref ints, following the same
        /// pattern as the other range queries.
        /// </summary>
        [DispId(236)]
        int GetManualFocusRange(ref int pMin, ref int pMax, ref int pInc);

        [DispId(238)]
        int GetFocusDistance();
    }
}
