// Stand-in for the OCR engine (see VaxAlprApi.cs): it reads no printed characters. It "reads" a plate only
// where the frame carries the plate block code below, and a frame without one gives no plate.
//
// The plate block code of a plate of n characters (1 to 16, each 0-9 or A-Z) is a grid of square cells,
// n + 4 columns wide and 12 rows high, upright in the frame (once the instance's rotation is applied):
//   - row 0, row 11, column 0 and column n + 3 are black (the frame);
//   - row 1, row 10, column 1 and column n + 2 are white (the quiet ring);
//   - column 2 + i, rows 2 to 9, holds character i as its 8-bit ASCII code, most significant bit in row 2,
//     black for 1 and white for 0.
// Black is a grey level under 128, white 128 or over; a cell side of 6 pixels or more survives JPEG.
// The plate's box is the code's frame: left, top, right, bottom in pixels (right and bottom exclusive). Its
// character height is the height of the 8 data rows. A character's confidence is the contrast of its weakest
// cell (100 for pure black or white, 0 at mid-grey), the plate's the mean of its characters'.
using System;
using System.Collections.Generic;
using System.Linq;

namespace vaxocr_api_dotnet
{
    internal sealed class PlateRead
    {
        public string Text;
        public int[] Box;
        public double[] CharConfidence;
        public double Confidence;
        public double CharHeight;
    }

    internal static class PlateCode
    {
        private const int Rows = 12;

        /// <summary>Every plate block code in a grey image of w x h bytes, rows top-down.</summary>
        public static List<PlateRead> Find(byte[] grey, int w, int h)
        {
            var found = new List<PlateRead>();
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w;)
                {
                    if (!Dark(grey, w, x, y)) { x++; continue; }
                    int x0 = x;
                    while (x < w && Dark(grey, w, x, y)) x++;
                    if (found.Any(p => x0 >= p.Box[0] && x0 < p.Box[2] && y >= p.Box[1] && y < p.Box[3])) continue;
                    var read = Read(grey, w, h, x0, y, x - x0);
                    if (read != null) found.Add(read);
                }
            return found;
        }

        private static bool Dark(byte[] grey, int w, int x, int y) => grey[y * w + x] < 128;

        private static int DarkRun(byte[] grey, int w, int h, int x, int y)
        {
            int n = 0;
            while (y + n < h && Dark(grey, w, x, y + n)) n++;
            return n;
        }

        // A code whose top bar is the dark run [x0, x0 + length) of row y, or null.
        private static PlateRead Read(byte[] grey, int w, int h, int x0, int y, int length)
        {
            int middle = x0 + length / 2;
            if (length < 15 || y > 0 && Dark(grey, w, middle, y - 1)) return null;
            int bar = DarkRun(grey, w, h, middle, y);
            int height = DarkRun(grey, w, h, x0 + bar / 2, y);
            double cell = height / (double)Rows;
            if (cell < 3) return null;
            int columns = (int)Math.Round(length / cell);
            if (columns < 5 || columns > 20) return null;
            double pitch = length / (double)columns;
            int n = columns - 4;
            var text = new char[n];
            var confidence = new double[n];
            for (int c = 0; c < columns; c++)
            {
                int code = 0;
                double weakest = 100;
                for (int r = 0; r < Rows; r++)
                {
                    double level = Level(grey, w, x0 + (c + 0.5) * pitch, y + (r + 0.5) * cell, Math.Min(pitch, cell) / 6);
                    bool black = level < 128;
                    bool frame = r == 0 || r == Rows - 1 || c == 0 || c == columns - 1;
                    bool ring = r == 1 || r == Rows - 2 || c == 1 || c == columns - 2;
                    if (frame) { if (!black) return null; }
                    else if (ring) { if (black) return null; }
                    else
                    {
                        code = code << 1 | (black ? 1 : 0);
                        weakest = Math.Min(weakest, Math.Abs(level - 127.5) / 127.5 * 100);
                    }
                }
                if (c < 2 || c >= columns - 2) continue;
                char ch = (char)code;
                if (!(ch >= '0' && ch <= '9' || ch >= 'A' && ch <= 'Z')) return null;
                text[c - 2] = ch;
                confidence[c - 2] = weakest;
            }
            return new PlateRead
            {
                Text = new string(text),
                Box = new[] { x0, y, x0 + length, y + height },
                CharConfidence = confidence,
                Confidence = confidence.Average(),
                CharHeight = 8 * cell
            };
        }

        // Mean grey level of the square of half side `half` around (cx, cy).
        private static double Level(byte[] grey, int w, double cx, double cy, double half)
        {
            int x0 = (int)(cx - half), x1 = (int)(cx + half), y0 = (int)(cy - half), y1 = (int)(cy + half);
            double sum = 0;
            for (int y = y0; y <= y1; y++)
                for (int x = x0; x <= x1; x++)
                    sum += grey[y * w + x];
            return sum / ((x1 - x0 + 1) * (y1 - y0 + 1));
        }
    }
}
