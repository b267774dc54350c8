/*
 * Lists paper sizes as 31 members whose values cover 14337 through 14367 with no gaps or repeats,
 * though they are declared out of numeric order. A zero-initialized PaperSizeEnum matches no
 * member, not even kPaperSizeDefault, so code that wants the default must set it explicitly.
 */
using System;
using System.Runtime.InteropServices;

namespace Inventor
{
    [Guid("D19E53E1-4E90-430E-9562-DEC50C715980")]
    public enum PaperSizeEnum
    {
        kPaperSizeLegal = 14352,
        kPaperSizeA6 = 14365,
        kPaperSizeA5 = 14343,
        kPaperSizeQuarto = 14354,
        /// <summary>
        /// Sorted by value, the list starts here at 14337 with kPaperSize10x14 and ends at 14367
        /// with kPaperSizeB6.
        /// </summary>
        kPaperSize10x14 = 14337,
        kPaperSizeA0 = 14357,
        kPaperSizeA1 = 14359,
        kPaperSizeA0Oversize = 14358,
        kPaperSizeA1Oversize = 14360,
        kPaperSizeB0 = 14366,
        kPaperSizeB1 = 14362,
        kPaperSizeB2 = 14363,
        kPaperSizeB3 = 14364,
        kPaperSizeB4 = 14344,
        kPaperSizeB5 = 14345,
        kPaperSizeCSheet = 14346,
        kPaperSizeDSheet = 14347,
        kPaperSizeESheet = 14348,
        kPaperSizeExecutive = 14349,
        kPaperSizeFolio = 14350,
        kPaperSizeLedger = 14351,
        kPaperSizeLetter = 14353,
        kPaperSize11x17 = 14338,
        kPaperSizeA2Oversize = 14361,
        kPaperSizeA2 = 14339,
        kPaperSizeA3 = 14340,
        kPaperSizeA4 = 14341,
        kPaperSizeA4Small = 14342,
        kPaperSizeB6 = 14367,
        kPaperSizeCustom = 14355,
        kPaperSizeDefault = 14356
    }
}
