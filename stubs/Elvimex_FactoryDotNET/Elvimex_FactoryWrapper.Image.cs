// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the image side of the
// wrapper - pixel formats and the other image enums, the image structures, and the J_Image_*
// functions (buffers, conversion, LUT, histogram, view windows). The work is done for real, in
// plain managed code (ImageOps.cs, ImageView.cs).
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Elvimex_FactoryDotNET
{
    public partial class Elvimex_FactoryWrapper
    {
        // GenICam PFNC codes (the GigE Vision codes are the same numbers) of the formats the
        // simulated cameras give and of the images made of them: the other Bayer patterns of a
        // rotated or flipped frame, the colour image of a Bayer frame and the DIB. Mono8 is named
        // in the four schemes the callers use.
        public enum EPixelFormatType : uint
        {
            Mono8 = 0x01080001, PFNC_Mono8 = 0x01080001, GVSP_PIX_MONO8 = 0x01080001, J_GVSP_PIX_MONO8 = 0x01080001,
            Mono10 = 0x01100003,
            Mono12 = 0x01100005,
            BayerGR8 = 0x01080008,
            BayerRG8 = 0x01080009,
            BayerGB8 = 0x0108000A,
            BayerBG8 = 0x0108000B,
            BayerGR10 = 0x0110000C,
            BayerRG10 = 0x0110000D,
            BayerGB10 = 0x0110000E,
            BayerBG10 = 0x0110000F,
            RGB8 = 0x02180014,
            BGRa8 = 0x02200017,
            RGB10 = 0x02300018,
            PFNC_RGB8_Planar = 0x02180021,
        }

        // The same codes as EPixelFormatType, so the two compare equal.
        public enum EPixelType : uint
        {
            Mono8 = 0x01080001,
        }

        public enum ESaveFileFormat
        {
            FILE_FORMAT_TIFF = 0, Tiff = 0,
            FILE_FORMAT_JPG = 1, Jpeg = 1, sfJPEG = 1,
            FILE_FORMAT_BMP = 2, Bmp = 2,
            FILE_FORMAT_ELVIMEX_RAW = 3, Elvimex = 3,
            FILE_FORMAT_RAW = 4, Raw = 4,
        }

        public enum EFlipType { Horizontal = 0, Flip_Horizontal = 0, Vertical = 1, Flip_Vertical = 1 }

        public enum ERotateType { Rotate_90_CW = 0, Rotate_90_CCW = 1, Rotate_180 = 2 }

        public enum EParallelProcessingMode { Auto = -1, Off = 0, Default_1 = 1, OpenMP_2 = 2 }

        public enum EColorInterpolationAlgorithm
        {
            NN = 0, NN_Neon = 1, Optimized_NN = 2, Optimized_NN_Neon = 3,
            Simple_NN = 4, Simple_NN_Neon = 5, Optimized_Simple_NN = 6, Optimized_Simple_NN_Neon = 7,
            ciaBilinear = 8,
        }

        public enum EIVWWindowType { EIVW_OVERLAPPEDWindow = 0, EIVW_CHILDWindow = 1 }

        public enum EIVWOptionType { EIVWO_AutoShowWindow = 0 }

        public struct ImageInfo
        {
            public EPixelFormatType PixelFormat;
            public uint SizeX;
            public uint SizeY;
            public uint ImageSize;
            public IntPtr ImageBuffer;
            public ulong TimeStamp;
        }

        // One table of UInt32 entries per colour; LutG/LutB are zero for a mono table.
        public struct LUTInfo
        {
            public uint LUTEntries;
            public uint Colors;
            public IntPtr LutR;
            public IntPtr LutG;
            public IntPtr LutB;
        }

        // One array of 32-bit counts per colour; HistG/HistB are zero for a mono histogram.
        public struct HistogramInfo
        {
            public uint HistEntries;
            public uint Colors;
            public IntPtr HistR;
            public IntPtr HistG;
            public IntPtr HistB;
        }

        public struct RECT
        {
            public int Left, Top, Right, Bottom;
            public RECT(int left, int top, int right, int bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
        }

        public struct POINT
        {
            public int X, Y;
            public POINT(int x, int y) { X = x; Y = y; }
        }

        public struct SIZE
        {
            public int cx, cy;
            public SIZE(int x, int y) { cx = x; cy = y; }
        }

        public struct IVWOptionValue
        {
            public bool BooleanValue;
        }

        // ---- image buffers -------------------------------------------------------------------

        public static EFactoryError J_Image_Malloc(ImageInfo src, ref ImageInfo dst, uint options = 0)
        {
            int size = Math.Max((int)src.ImageSize, ImageOps.ConvertedSize(src));
            if (size <= 0) return EFactoryError.Invalid_Parameter;
            dst = src;
            dst.ImageBuffer = ImageOps.Alloc(size);
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_MallocDIB(ImageInfo src, ref ImageInfo dst)
        {
            int size = (int)(src.SizeX * src.SizeY * 4);
            dst = src;
            dst.ImageBuffer = IntPtr.Zero;
            if (size <= 0) return EFactoryError.Invalid_Parameter;
            dst.ImageBuffer = ImageOps.Alloc(size);
            dst.ImageSize = (uint)size;
            dst.PixelFormat = EPixelFormatType.BGRa8;
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_Free(ref ImageInfo image)
        {
            ImageOps.Free(image.ImageBuffer);
            image.ImageBuffer = IntPtr.Zero;
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_FromRawToDIB(ImageInfo src, ref ImageInfo dst, uint redGain, uint greenGain, uint blueGain)
        {
            return ImageOps.ToDIB(src, ref dst, EColorInterpolationAlgorithm.ciaBilinear, true, redGain, greenGain, blueGain);
        }

        public static EFactoryError J_Image_FromRawToImage(ImageInfo src, ref ImageInfo dst, uint redGain, uint greenGain, uint blueGain)
        {
            return ImageOps.ToImage(src, ref dst, EColorInterpolationAlgorithm.ciaBilinear, redGain, greenGain, blueGain);
        }

        public static EFactoryError J_Image_FromRawToImage(ImageInfo src, ref ImageInfo dst, EColorInterpolationAlgorithm algorithm, uint redGain, uint greenGain, uint blueGain)
        {
            return ImageOps.ToImage(src, ref dst, algorithm, redGain, greenGain, blueGain);
        }

        public static EFactoryError J_Image_SaveFileEx(ImageInfo image, string fileName, ESaveFileFormat format, byte quality = 75)
        {
            return ImageOps.Save(image, fileName, format, quality);
        }

        public static EFactoryError J_Image_LUT(ref ImageInfo image, LUTInfo lut)
        {
            return ImageOps.ApplyLUT(ref image, lut);
        }

        public static EFactoryError J_Image_Rotate(ref ImageInfo image, ERotateType rotation)
        {
            return ImageOps.Transform(ref image, rotation == ERotateType.Rotate_90_CW ? 1 : rotation == ERotateType.Rotate_90_CCW ? 2 : 3);
        }

        public static EFactoryError J_Image_Flip(ref ImageInfo image, EFlipType flip)
        {
            return ImageOps.Transform(ref image, flip == EFlipType.Horizontal ? 4 : 5);
        }

        // No frame grabber converts here, so a known format is compatible with itself.
        public static EFactoryError J_Image_Get_Compatible_PixelFormat(IntPtr handle, string pixelFormatName, StringBuilder result, int capacity = 512)
        {
            EPixelFormatType format;
            if (pixelFormatName == null || !Enum.TryParse(pixelFormatName, true, out format) || ImageOps.Layout(format) == null)
                return EFactoryError.NotAvailable;
            result.Length = 0;
            result.Append(pixelFormatName);
            return EFactoryError.Success;
        }

        // Images are converted on the calling thread whatever the mode.
        public static EFactoryError J_Image_EnableParallelProcessing(EParallelProcessingMode mode)
        {
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_ResizeChildWindow(IntPtr windowHandle, RECT rect)
        {
            return ImageView.ResizeView(windowHandle, rect) ? EFactoryError.Success : EFactoryError.Invalid_Handle;
        }

        // ---- LUT ---------------------------------------------------------------------------

        public static EFactoryError J_Image_MallocLUT(ImageInfo image, ref LUTInfo lut)
        {
            ImageOps.PixelLayout layout = ImageOps.LayoutOrGuess(image.PixelFormat);
            ImageOps.AllocLUT(ref lut, 1u << layout.Depth, layout.Colors);
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_FreeLUT(ref LUTInfo lut)
        {
            ImageOps.Free(lut.LutR);
            ImageOps.Free(lut.LutG);
            ImageOps.Free(lut.LutB);
            lut = new LUTInfo();
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_ConvertLUT(LUTInfo src, ref LUTInfo dst)
        {
            return ImageOps.ConvertLUT(src, ref dst);
        }

        public static EFactoryError J_Image_LoadLUT(ref LUTInfo lut, string fileName)
        {
            return ImageOps.LoadLUT(ref lut, fileName);
        }

        public static EFactoryError J_Image_SaveLUT(LUTInfo lut, string fileName)
        {
            return ImageOps.SaveLUT(lut, fileName);
        }

        public static EFactoryError J_Image_GetLUTValue(LUTInfo lut, uint color, uint index, ref uint value)
        {
            IntPtr table = ImageOps.LutTable(lut, color);
            if (table == IntPtr.Zero || index >= lut.LUTEntries) return EFactoryError.Invalid_Parameter;
            value = (uint)Marshal.ReadInt32(table, (int)index * 4);
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_SetLUTValue(LUTInfo lut, uint color, uint index, uint value)
        {
            IntPtr table = ImageOps.LutTable(lut, color);
            if (table == IntPtr.Zero || index >= lut.LUTEntries) return EFactoryError.Invalid_Parameter;
            Marshal.WriteInt32(table, (int)index * 4, (int)Math.Min(value, lut.LUTEntries - 1));
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_CreateGammaLUT(ref LUTInfo lut, uint color, double gamma)
        {
            if (gamma <= 0) return EFactoryError.Invalid_Parameter;
            double max = lut.LUTEntries - 1.0;
            return ImageOps.FillLUT(lut, color, i => max * Math.Pow(i / max, 1.0 / gamma));
        }

        // Input up to x1 gives y1, from x2 on gives y2, a straight line between.
        public static EFactoryError J_Image_CreateLinearLUT(ref LUTInfo lut, uint color, uint x1, uint x2, uint y1, uint y2)
        {
            return ImageOps.FillLUT(lut, color, i => i <= x1 ? y1 : i >= x2 ? y2 : y1 + ((double)y2 - y1) * (i - x1) / ((double)x2 - x1));
        }

        // Straight lines from (0,0) through the two knees to (max,max).
        public static EFactoryError J_Image_CreateKneeLUT(ref LUTInfo lut, uint color, POINT p1, POINT p2)
        {
            double max = lut.LUTEntries - 1.0;
            double[] xs = { 0, p1.X, p2.X, max };
            double[] ys = { 0, p1.Y, p2.Y, max };
            return ImageOps.FillLUT(lut, color, i =>
            {
                for (int k = 1; k < 4; k++)
                    if (i <= xs[k])
                        return xs[k] == xs[k - 1] ? ys[k] : ys[k - 1] + (ys[k] - ys[k - 1]) * (i - xs[k - 1]) / (xs[k] - xs[k - 1]);
                return max;
            });
        }

        // ---- histogram -----------------------------------------------------------------------

        public static EFactoryError J_Image_MallocHistogram(ImageInfo image, ref HistogramInfo histogram)
        {
            ImageOps.PixelLayout layout = ImageOps.Layout(image.PixelFormat);
            if (layout == null) return EFactoryError.Invalid_Parameter;
            histogram = new HistogramInfo();
            histogram.HistEntries = 1u << layout.Depth;
            histogram.Colors = layout.Colors;
            int bytes = (int)histogram.HistEntries * 4;
            histogram.HistR = ImageOps.Alloc(bytes, true);
            if (histogram.Colors > 1)
            {
                histogram.HistG = ImageOps.Alloc(bytes, true);
                histogram.HistB = ImageOps.Alloc(bytes, true);
            }
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_FreeHistogram(ref HistogramInfo histogram)
        {
            ImageOps.Free(histogram.HistR);
            ImageOps.Free(histogram.HistG);
            ImageOps.Free(histogram.HistB);
            histogram = new HistogramInfo();
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_CreateHistogram(ImageInfo image, RECT area, ref HistogramInfo histogram)
        {
            return ImageOps.Histogram(image, area, histogram);
        }

        public static EFactoryError J_Image_GetHistogramValue(HistogramInfo histogram, uint color, uint index, ref uint value)
        {
            IntPtr table = color == 0 ? histogram.HistR : color == 1 ? histogram.HistG : color == 2 ? histogram.HistB : IntPtr.Zero;
            if (table == IntPtr.Zero || index >= histogram.HistEntries) return EFactoryError.Invalid_Parameter;
            value = (uint)Marshal.ReadInt32(table, (int)index * 4);
            return EFactoryError.Success;
        }

        // ---- view windows --------------------------------------------------------------------

        public static EFactoryError J_Image_OpenViewWindowEx(EIVWWindowType windowType, string title, RECT viewRect, SIZE imageSize, IntPtr parentHwnd, ref IntPtr windowHandle)
        {
            ImageView view = ImageView.Open(windowType == EIVWWindowType.EIVW_CHILDWindow ? parentHwnd : IntPtr.Zero, title, viewRect);
            if (view == null) return EFactoryError.Invalid_Handle;
            windowHandle = view.Handle;
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_SetViewWindowOption(IntPtr windowHandle, EIVWOptionType option, IVWOptionValue value)
        {
            ImageView view = ImageView.Find(windowHandle);
            if (view == null) return EFactoryError.Invalid_Handle;
            if (option == EIVWOptionType.EIVWO_AutoShowWindow) view.AutoShow = value.BooleanValue;
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_CloseViewWindow(IntPtr windowHandle)
        {
            ImageView view = ImageView.Find(windowHandle);
            if (view == null) return EFactoryError.Invalid_Handle;
            view.CloseView();
            return EFactoryError.Success;
        }

        public static EFactoryError J_Image_ShowImage(IntPtr windowHandle, ImageInfo image, uint redGain = 4096, uint greenGain = 4096, uint blueGain = 4096)
        {
            ImageView view = ImageView.Find(windowHandle);
            if (view == null) return EFactoryError.Invalid_Handle;
            System.Drawing.Bitmap bitmap;
            EFactoryError err = ImageOps.ToBitmap(image, EColorInterpolationAlgorithm.ciaBilinear, true, redGain, greenGain, blueGain, out bitmap);
            if (err != EFactoryError.Success) return err;
            view.SetImage(bitmap);
            return EFactoryError.Success;
        }
    }
}
