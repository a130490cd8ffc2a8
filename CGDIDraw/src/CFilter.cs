/*
 * Pixelates a region of a bitmap by replacing each rectangular block with its average colour,
 * written straight into the locked pixel memory. Mosaic clips the region, locks the whole bitmap,
 * and for each block sums the channels in one pass, then writes their integer mean in a second
 * pass. The lock is released in finally, even if a step throws.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace CGDIDraw
{
    /// <summary>
    /// Image filters that change a bitmap in place.
    /// </summary>
    unsafe public class CFilter
    {
        /// <summary>
        /// Pixelates objRect, clipped to the bitmap: each block of intBlockWidth x intBlockHeight,
        /// counted from the clipped rectangle's top-left, takes the average colour of its own
        /// pixels. Blocks at the right and bottom edges are partial. Pixels outside stay.
        /// </summary>
        public static void Mosaic(Bitmap objBitmap, Rectangle objRect, int intBlockWidth, int intBlockHeight)
        {
            // Clipping first keeps every pointer inside the locked buffer; for example,
            // (-5,-5,20,20) on a 10x10 bitmap becomes (0,0,10,10).
            Rectangle objArea = Rectangle.Intersect(objRect, new Rectangle(Point.Empty, objBitmap.Size));
            if (objArea.Width <= 0 || objArea.Height <= 0)
            {
                return;
            }

            // Locking as Format32bppArgb gives four bytes per pixel in B, G, R, A order, which the
            // 4-byte pointer steps and channel indexes rely on.
            BitmapData objData = objBitmap.LockBits(new Rectangle(Point.Empty, objBitmap.Size), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);
            try
            {
                for (int intTop = 0; intTop < objArea.Height; intTop += intBlockHeight)
                {
                    int intBottom = Math.Min(intTop + intBlockHeight, objArea.Height);
                    for (int intLeft = 0; intLeft < objArea.Width; intLeft += intBlockWidth)
                    {
                        // Edge blocks are cut short: with an area 10 wide and blocks 4 wide, the
                        // last block spans 8 to 10.
                        int intRight = Math.Min(intLeft + intBlockWidth, objArea.Width);
                        long lngB = 0, lngG = 0, lngR = 0, lngA = 0;
                        for (int y = intTop; y < intBottom; y++)
                        {
                            byte* pPixel = (byte*)objData.Scan0 + (objArea.Y + y) * objData.Stride + (objArea.X + intLeft) * 4;
                            for (int x = intLeft; x < intRight; x++, pPixel += 4)
                            {
                                lngB += pPixel[0];
                                lngG += pPixel[1];
                                lngR += pPixel[2];
                                lngA += pPixel[3];
                            }
                        }

                        // Integer division truncates the mean: a channel summing to 10 over 4
                        // pixels becomes 2.
                        long lngCount = (long)(intBottom - intTop) * (intRight - intLeft);
                        for (int y = intTop; y < intBottom; y++)
                        {
                            byte* pPixel = (byte*)objData.Scan0 + (objArea.Y + y) * objData.Stride + (objArea.X + intLeft) * 4;
                            for (int x = intLeft; x < intRight; x++, pPixel += 4)
                            {
                                pPixel[0] = (byte)(lngB / lngCount);
                                pPixel[1] = (byte)(lngG / lngCount);
                                pPixel[2] = (byte)(lngR / lngCount);
                                pPixel[3] = (byte)(lngA / lngCount);
                            }
                        }
                    }
                }
            }
            finally
            {
                objBitmap.UnlockBits(objData);
            }
        }
    }
}
