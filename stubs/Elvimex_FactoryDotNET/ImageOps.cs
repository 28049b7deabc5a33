// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the stand-in's own image
// code behind the J_Image_* functions and the simulated cameras - pixel layouts, buffers, the
// test pattern, LUT, rotate/flip, colour interpolation, histogram, conversion and file saving.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using static Elvimex_FactoryDotNET.Elvimex_FactoryWrapper;

namespace Elvimex_FactoryDotNET
{
    internal static class ImageOps
    {
        internal enum Kind { Mono, Bayer, Interleaved }

        internal class PixelLayout
        {
            public EPixelFormatType Format;
            public Kind Kind;
            public int Depth;          // significant bits per component
            public int Bytes;          // bytes per stored component (1 or 2)
            public string Pattern;     // Bayer: colours of (0,0) (1,0) (0,1) (1,1)
            public uint Colors { get { return Kind == Kind.Mono ? 1u : 3u; } }
            public int Channels { get { return Kind == Kind.Interleaved ? 3 : 1; } }
            public int Max { get { return (1 << Depth) - 1; } }
            public int FrameSize(int w, int h) { return w * h * Bytes * Channels; }
        }

        // An image as plain components: C = 1 (mono/Bayer) or 3 (R,G,B) per pixel.
        internal class Img
        {
            public int W, H, C, Depth;
            public string Pattern;
            public ushort[] D;
            public Img(int w, int h, int c, int depth) { W = w; H = h; C = c; Depth = depth; D = new ushort[w * h * c]; }
            public int Max { get { return (1 << Depth) - 1; } }
            // 0 = R, 1 = G, 2 = B of a Bayer site.
            public int SiteColor(int x, int y)
            {
                char c = Pattern[(y & 1) * 2 + (x & 1)];
                return c == 'R' ? 0 : c == 'G' ? 1 : 2;
            }
        }

        static readonly Dictionary<uint, PixelLayout> layouts = new Dictionary<uint, PixelLayout>();

        static void Add(EPixelFormatType f, Kind k, int depth, string pattern = null)
        {
            layouts[(uint)f] = new PixelLayout { Format = f, Kind = k, Depth = depth, Bytes = depth > 8 ? 2 : 1, Pattern = pattern };
        }

        static ImageOps()
        {
            Add(EPixelFormatType.Mono8, Kind.Mono, 8);
            Add(EPixelFormatType.Mono10, Kind.Mono, 10);
            Add(EPixelFormatType.Mono12, Kind.Mono, 12);
            EPixelFormatType[] bayer =
            {
                EPixelFormatType.BayerGR8, EPixelFormatType.BayerRG8, EPixelFormatType.BayerGB8, EPixelFormatType.BayerBG8,
                EPixelFormatType.BayerGR10, EPixelFormatType.BayerRG10, EPixelFormatType.BayerGB10, EPixelFormatType.BayerBG10,
            };
            string[] patterns = { "GRBG", "RGGB", "GBRG", "BGGR" };
            int[] depths = { 8, 10 };
            for (int i = 0; i < bayer.Length; i++) Add(bayer[i], Kind.Bayer, depths[i / 4], patterns[i % 4]);
            Add(EPixelFormatType.RGB8, Kind.Interleaved, 8);
            Add(EPixelFormatType.RGB10, Kind.Interleaved, 10);
        }

        // Null for packed and other formats this stand-in does not handle.
        internal static PixelLayout Layout(EPixelFormatType format)
        {
            PixelLayout l;
            return layouts.TryGetValue((uint)format & 0x7FFFFFFF, out l) ? l : null;
        }

        // For LUT sizing: a known layout, else the depth from the code's bit count (Mono8 when none).
        internal static PixelLayout LayoutOrGuess(EPixelFormatType format)
        {
            PixelLayout l = Layout(format);
            if (l != null) return l;
            uint code = (uint)format;
            int bits = (int)((code >> 16) & 0xFF);
            bool color = (code & 0x02000000) != 0;
            int depth = color ? bits / 3 : bits;
            if (depth < 8 || depth > 16) return Layout(EPixelFormatType.Mono8);
            return new PixelLayout { Format = format, Kind = color ? Kind.Interleaved : Kind.Mono, Depth = depth, Bytes = depth > 8 ? 2 : 1 };
        }

        static PixelLayout Find(Kind kind, int depth, string pattern)
        {
            foreach (PixelLayout l in layouts.Values)
                if (l.Kind == kind && l.Depth == depth && l.Pattern == pattern)
                    return l;
            return null;
        }

        // ---- unmanaged buffers ---------------------------------------------------------------

        static readonly Dictionary<IntPtr, int> allocations = new Dictionary<IntPtr, int>();

        internal static IntPtr Alloc(int size, bool zero = false)
        {
            IntPtr p = Marshal.AllocHGlobal(Math.Max(size, 1));
            if (zero) Marshal.Copy(new byte[size], 0, p, size);
            lock (allocations) allocations[p] = size;
            return p;
        }

        // Frees only buffers this stand-in allocated; anything else is left alone.
        internal static void Free(IntPtr p)
        {
            if (p == IntPtr.Zero) return;
            lock (allocations)
            {
                if (!allocations.Remove(p)) return;
            }
            Marshal.FreeHGlobal(p);
        }

        static int Capacity(IntPtr p, uint fallback)
        {
            int size;
            lock (allocations) return allocations.TryGetValue(p, out size) ? size : (int)fallback;
        }

        // Makes sure dst holds at least size bytes, replacing a too small buffer of ours.
        static void Ensure(ref ImageInfo dst, int size)
        {
            if (dst.ImageBuffer != IntPtr.Zero && Capacity(dst.ImageBuffer, dst.ImageSize) >= size) return;
            Free(dst.ImageBuffer);
            dst.ImageBuffer = Alloc(size);
        }

        internal static ImageInfo Copy(ImageInfo src)
        {
            ImageInfo dst = src;
            dst.ImageBuffer = Alloc((int)src.ImageSize);
            byte[] bytes = new byte[src.ImageSize];
            Marshal.Copy(src.ImageBuffer, bytes, 0, bytes.Length);
            Marshal.Copy(bytes, 0, dst.ImageBuffer, bytes.Length);
            return dst;
        }

        // Size of the image FromRawToImage makes of src.
        internal static int ConvertedSize(ImageInfo src)
        {
            PixelLayout l = Layout(src.PixelFormat);
            if (l == null) return (int)src.ImageSize;
            return (int)(src.SizeX * src.SizeY) * l.Bytes * (l.Kind == Kind.Mono ? 1 : 3);
        }

        // ---- reading and writing pixel data --------------------------------------------------

        internal static Img Read(ImageInfo image, PixelLayout l)
        {
            int w = (int)image.SizeX, h = (int)image.SizeY, n = w * h;
            if (image.ImageBuffer == IntPtr.Zero || n <= 0 || l.FrameSize(w, h) > Capacity(image.ImageBuffer, image.ImageSize)) return null;
            byte[] b = new byte[l.FrameSize(w, h)];
            Marshal.Copy(image.ImageBuffer, b, 0, b.Length);
            Img img = new Img(w, h, l.Channels, l.Depth) { Pattern = l.Pattern };
            ushort[] d = img.D;
            for (int i = 0; i < d.Length; i++) d[i] = Get(b, i, l.Bytes, l.Max);
            return img;
        }

        static ushort Get(byte[] b, int index, int bytes, int max)
        {
            int v = bytes == 1 ? b[index] : b[index * 2] | (b[index * 2 + 1] << 8);
            return (ushort)Math.Min(v, max);
        }

        // Writes img in layout l into image (buffer must hold it) and sets its size fields.
        internal static void Write(Img img, PixelLayout l, ref ImageInfo image)
        {
            byte[] b = new byte[l.FrameSize(img.W, img.H)];
            ushort[] d = img.D;
            for (int i = 0; i < d.Length; i++) Put(b, i, l.Bytes, d[i]);
            Marshal.Copy(b, 0, image.ImageBuffer, b.Length);
            image.PixelFormat = l.Format;
            image.SizeX = (uint)img.W;
            image.SizeY = (uint)img.H;
            image.ImageSize = (uint)b.Length;
        }

        static void Put(byte[] b, int index, int bytes, ushort v)
        {
            if (bytes == 1) b[index] = (byte)v;
            else { b[index * 2] = (byte)v; b[index * 2 + 1] = (byte)(v >> 8); }
        }

        // ---- the simulated camera's picture --------------------------------------------------

        // A moving picture seen through the ROI at (offsetX, offsetY). Pattern 0: diagonal colour
        // waves drifting with the frame number over a vertical ramp, with a slight colour cast so
        // white balance has something to correct; 1/2: grey ramps moving right/down; 3: colour
        // bars moving right. light scales the picture (exposure and gain), black is added (8-bit).
        internal static ImageInfo TestFrame(PixelLayout l, int w, int h, int offsetX, int offsetY, long frame, int pattern = 0, double light = 1, int black = 0)
        {
            int max = l.Max, t = (int)(frame * 6 % 512), lightFix = (int)Math.Min(light * 256, 1 << 20);
            byte[] b = new byte[l.FrameSize(w, h)];
            int[] tri = new int[512];
            for (int i = 0; i < 512; i++) tri[i] = i < 256 ? i : 511 - i;
            int[] bars = { 0xFFFFFF, 0xFFFF00, 0x00FFFF, 0x00FF00, 0xFF00FF, 0xFF0000, 0x0000FF, 0x000000 };
            int[] rx = new int[w];
            for (int x = 0; x < w; x++) rx[x] = tri[(x + offsetX + t) & 511] * 3;
            int[] rgb = new int[3];
            for (int y = 0; y < h; y++)
            {
                int sy = y + offsetY, ramp = (sy * 2) & 255, by = tri[(sy * 2 + t) & 511] * 3 + ramp;
                int blockY = (sy >> 6) + (int)(frame >> 4);
                for (int x = 0; x < w; x++)
                {
                    int sx = x + offsetX;
                    int r, g, bl;
                    if (pattern == 1) r = g = bl = (sx + t) & 255;
                    else if (pattern == 2) r = g = bl = (sy + t) & 255;
                    else if (pattern == 3)
                    {
                        int c = bars[((sx + t) & 511) >> 6];
                        r = c >> 16; g = (c >> 8) & 255; bl = c & 255;
                    }
                    else if (((sx >> 6) + blockY) % 7 == 0) r = g = bl = 255 - ramp;
                    else
                    {
                        r = ((rx[x] + ramp) * 7) >> 5;
                        g = (tri[(sx + sy - t) & 511] * 3 + ramp) >> 2;
                        bl = (by * 3) >> 4;
                    }
                    if (lightFix != 256) { r = (r * lightFix) >> 8; g = (g * lightFix) >> 8; bl = (bl * lightFix) >> 8; }
                    r = Math.Min(255, r + black); g = Math.Min(255, g + black); bl = Math.Min(255, bl + black);
                    int i = y * w + x;
                    switch (l.Kind)
                    {
                        case Kind.Mono:
                            Put(b, i, l.Bytes, Scale((r * 77 + g * 150 + bl * 29) >> 8, max));
                            break;
                        case Kind.Bayer:
                            char site = l.Pattern[(y & 1) * 2 + (x & 1)];
                            Put(b, i, l.Bytes, Scale(site == 'R' ? r : site == 'G' ? g : bl, max));
                            break;
                        case Kind.Interleaved:
                            rgb[0] = r; rgb[1] = g; rgb[2] = bl;
                            for (int c = 0; c < 3; c++) Put(b, i * 3 + c, l.Bytes, Scale(rgb[c], max));
                            break;
                    }
                }
            }
            ImageInfo info = new ImageInfo();
            info.ImageBuffer = Alloc(b.Length);
            Marshal.Copy(b, 0, info.ImageBuffer, b.Length);
            info.PixelFormat = l.Format;
            info.SizeX = (uint)w;
            info.SizeY = (uint)h;
            info.ImageSize = (uint)b.Length;
            return info;
        }

        static ushort Scale(int v8, int max) { return (ushort)(v8 * max / 255); }

        // ---- colour ------------------------------------------------------------------------

        // Bayer data to R,G,B; NN variants copy the nearest site of each colour in the 2x2 cell,
        // bilinear averages the neighbouring sites of each colour.
        internal static Img Demosaic(Img src, EColorInterpolationAlgorithm algorithm)
        {
            Img dst = new Img(src.W, src.H, 3, src.Depth);
            int w = src.W, h = src.H;
            bool bilinear = algorithm == EColorInterpolationAlgorithm.ciaBilinear;
            int[] sum = new int[3], cnt = new int[3];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    int i = (y * w + x) * 3;
                    int own = src.SiteColor(x, y);
                    sum[0] = sum[1] = sum[2] = cnt[0] = cnt[1] = cnt[2] = 0;
                    if (bilinear)
                    {
                        for (int dy = -1; dy <= 1; dy++)
                            for (int dx = -1; dx <= 1; dx++)
                            {
                                int xx = x + dx, yy = y + dy;
                                if (xx < 0 || yy < 0 || xx >= w || yy >= h) continue;
                                int c = src.SiteColor(xx, yy);
                                sum[c] += src.D[yy * w + xx]; cnt[c]++;
                            }
                    }
                    else
                    {
                        int cx = Math.Min(x & ~1, w - 2), cy = Math.Min(y & ~1, h - 2);
                        for (int dy = 0; dy < 2; dy++)
                            for (int dx = 0; dx < 2; dx++)
                            {
                                int xx = Math.Max(cx, 0) + dx, yy = Math.Max(cy, 0) + dy;
                                if (xx >= w || yy >= h) continue;
                                int c = src.SiteColor(xx, yy);
                                if (cnt[c] == 0) { sum[c] = src.D[yy * w + xx]; cnt[c] = 1; }
                            }
                    }
                    for (int c = 0; c < 3; c++)
                        dst.D[i + c] = c == own ? src.D[y * w + x] : cnt[c] > 0 ? (ushort)(sum[c] / cnt[c]) : (ushort)0;
                }
            return dst;
        }

        static void ApplyGains(Img img, uint r, uint g, uint b)
        {
            if (img.C != 3 || (r == 4096 && g == 4096 && b == 4096)) return;
            uint[] gains = { r, g, b };
            int max = img.Max;
            for (int i = 0; i < img.D.Length; i++)
                img.D[i] = (ushort)Math.Min((long)img.D[i] * gains[i % 3] / 4096, max);
        }

        // The image as R,G,B (or mono) with gains applied; Bayer data is interpolated when asked,
        // else shown as it is.
        static Img ToColor(ImageInfo src, PixelLayout l, EColorInterpolationAlgorithm algorithm, bool interpolate, uint r, uint g, uint b)
        {
            Img img = Read(src, l);
            if (img == null) return null;
            if (l.Kind == Kind.Bayer && interpolate) img = Demosaic(img, algorithm);
            ApplyGains(img, r, g, b);
            return img;
        }

        internal static EFactoryError ToImage(ImageInfo src, ref ImageInfo dst, EColorInterpolationAlgorithm algorithm, uint r, uint g, uint b)
        {
            PixelLayout l = Layout(src.PixelFormat);
            if (l == null) return EFactoryError.Invalid_Parameter;
            Img img = ToColor(src, l, algorithm, true, r, g, b);
            if (img == null) return EFactoryError.Invalid_Parameter;
            PixelLayout outLayout = img.C == 1 ? l : Find(Kind.Interleaved, img.Depth, null);
            Ensure(ref dst, outLayout.FrameSize(img.W, img.H));
            Write(img, outLayout, ref dst);
            dst.TimeStamp = src.TimeStamp;
            return EFactoryError.Success;
        }

        // 8-bit B,G,R,A bytes of the image, as a 32-bit DIB holds them.
        static byte[] ToBGRA(Img img)
        {
            int n = img.W * img.H, shift = img.Depth - 8;
            byte[] px = new byte[n * 4];
            for (int i = 0; i < n; i++)
            {
                int r, g, b;
                if (img.C == 3) { r = img.D[i * 3]; g = img.D[i * 3 + 1]; b = img.D[i * 3 + 2]; }
                else r = g = b = img.D[i];
                px[i * 4] = (byte)(b >> shift); px[i * 4 + 1] = (byte)(g >> shift); px[i * 4 + 2] = (byte)(r >> shift); px[i * 4 + 3] = 255;
            }
            return px;
        }

        internal static EFactoryError ToDIB(ImageInfo src, ref ImageInfo dst, EColorInterpolationAlgorithm algorithm, bool interpolate, uint r, uint g, uint b)
        {
            PixelLayout l = Layout(src.PixelFormat);
            if (l == null) return EFactoryError.Invalid_Parameter;
            byte[] px = BGRA(src, l, algorithm, interpolate, r, g, b);
            if (px == null) return EFactoryError.Invalid_Parameter;
            Ensure(ref dst, px.Length);
            Marshal.Copy(px, 0, dst.ImageBuffer, px.Length);
            dst.PixelFormat = EPixelFormatType.BGRa8;
            dst.SizeX = src.SizeX;
            dst.SizeY = src.SizeY;
            dst.ImageSize = (uint)px.Length;
            dst.TimeStamp = src.TimeStamp;
            return EFactoryError.Success;
        }

        internal static EFactoryError ToBitmap(ImageInfo src, EColorInterpolationAlgorithm algorithm, bool interpolate, uint r, uint g, uint b, out Bitmap bitmap)
        {
            bitmap = null;
            PixelLayout l = Layout(src.PixelFormat);
            if (l == null) return EFactoryError.Invalid_Parameter;
            byte[] px = BGRA(src, l, algorithm, interpolate, r, g, b);
            if (px == null) return EFactoryError.Invalid_Parameter;
            bitmap = FromBGRA(px, (int)src.SizeX, (int)src.SizeY, PixelFormat.Format32bppRgb);
            return EFactoryError.Success;
        }

        static byte[] BGRA(ImageInfo src, PixelLayout l, EColorInterpolationAlgorithm algorithm, bool interpolate, uint r, uint g, uint b)
        {
            Img img = ToColor(src, l, algorithm, interpolate, r, g, b);
            return img != null ? ToBGRA(img) : null;
        }

        static Bitmap FromBGRA(byte[] px, int w, int h, PixelFormat format)
        {
            Bitmap bitmap = new Bitmap(w, h, format);
            BitmapData data = bitmap.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, format);
            int bpp = format == PixelFormat.Format24bppRgb ? 3 : 4;
            byte[] row = new byte[w * bpp];
            for (int y = 0; y < h; y++)
            {
                if (bpp == 4) Marshal.Copy(px, y * w * 4, data.Scan0 + y * data.Stride, w * 4);
                else
                {
                    for (int x = 0; x < w; x++)
                        for (int k = 0; k < 3; k++) row[x * 3 + k] = px[(y * w + x) * 4 + k];
                    Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, row.Length);
                }
            }
            bitmap.UnlockBits(data);
            return bitmap;
        }

        // ---- LUT, rotate, flip -----------------------------------------------------------------

        internal static IntPtr LutTable(LUTInfo lut, uint color)
        {
            if (lut.Colors <= 1) return color <= 2 ? lut.LutR : IntPtr.Zero;
            return color == 0 ? lut.LutR : color == 1 ? lut.LutG : color == 2 ? lut.LutB : IntPtr.Zero;
        }

        static uint[] ReadTable(IntPtr table, uint entries)
        {
            int[] v = new int[entries];
            Marshal.Copy(table, v, 0, v.Length);
            uint[] u = new uint[entries];
            for (int i = 0; i < v.Length; i++) u[i] = (uint)v[i];
            return u;
        }

        internal static void AllocLUT(ref LUTInfo lut, uint entries, uint colors)
        {
            lut = new LUTInfo();
            lut.LUTEntries = entries;
            lut.Colors = colors;
            int[] identity = new int[entries];
            for (int i = 0; i < identity.Length; i++) identity[i] = i;
            for (int c = 0; c < colors; c++)
            {
                IntPtr p = Alloc(identity.Length * 4);
                Marshal.Copy(identity, 0, p, identity.Length);
                if (c == 0) lut.LutR = p; else if (c == 1) lut.LutG = p; else lut.LutB = p;
            }
        }

        internal static EFactoryError FillLUT(LUTInfo lut, uint color, Func<double, double> curve)
        {
            IntPtr table = color < lut.Colors ? LutTable(lut, color) : IntPtr.Zero;
            if (table == IntPtr.Zero) return EFactoryError.Invalid_Parameter;
            int[] v = new int[lut.LUTEntries];
            for (int i = 0; i < v.Length; i++)
                v[i] = (int)Math.Max(0, Math.Min(lut.LUTEntries - 1, Math.Round(curve(i))));
            Marshal.Copy(v, 0, table, v.Length);
            return EFactoryError.Success;
        }

        internal static EFactoryError ConvertLUT(LUTInfo src, ref LUTInfo dst)
        {
            if (src.LutR == IntPtr.Zero || src.LUTEntries < 2) return EFactoryError.Invalid_Parameter;
            if (dst.LutR == IntPtr.Zero) AllocLUT(ref dst, src.LUTEntries, src.Colors);
            double sMax = src.LUTEntries - 1, dMax = dst.LUTEntries - 1;
            for (uint c = 0; c < dst.Colors; c++)
            {
                uint[] s = ReadTable(LutTable(src, c < src.Colors ? c : 0), src.LUTEntries);
                int[] d = new int[dst.LUTEntries];
                for (int i = 0; i < d.Length; i++)
                    d[i] = (int)Math.Round(s[(int)Math.Round(i * sMax / dMax)] * dMax / sMax);
                Marshal.Copy(d, 0, LutTable(dst, c), d.Length);
            }
            return EFactoryError.Success;
        }

        // Text file of the stand-in's own: "Entries=n", "Colors=n", then "index value [value value]".
        internal static EFactoryError SaveLUT(LUTInfo lut, string fileName)
        {
            if (lut.LutR == IntPtr.Zero) return EFactoryError.Invalid_Parameter;
            if (string.IsNullOrEmpty(fileName)) return EFactoryError.Invalid_FileName;
            uint[][] t = new uint[lut.Colors][];
            for (uint c = 0; c < lut.Colors; c++) t[c] = ReadTable(LutTable(lut, c), lut.LUTEntries);
            try
            {
                using (StreamWriter w = new StreamWriter(fileName))
                {
                    w.WriteLine("; Lookup table (camera SDK stand-in format)");
                    w.WriteLine("Entries=" + lut.LUTEntries);
                    w.WriteLine("Colors=" + lut.Colors);
                    for (int i = 0; i < lut.LUTEntries; i++)
                    {
                        w.Write(i);
                        for (int c = 0; c < t.Length; c++) w.Write(" " + t[c][i]);
                        w.WriteLine();
                    }
                }
            }
            catch (Exception) { return EFactoryError.IOerror; }
            return EFactoryError.Success;
        }

        internal static EFactoryError LoadLUT(ref LUTInfo lut, string fileName)
        {
            if (string.IsNullOrEmpty(fileName) || !File.Exists(fileName)) return EFactoryError.Invalid_FileName;
            uint entries = 0, colors = 0;
            List<string[]> rows = new List<string[]>();
            try
            {
                foreach (string raw in File.ReadAllLines(fileName))
                {
                    string line = raw.Trim();
                    if (line.Length == 0 || line.StartsWith(";")) continue;
                    if (line.StartsWith("Entries=")) entries = uint.Parse(line.Substring(8), CultureInfo.InvariantCulture);
                    else if (line.StartsWith("Colors=")) colors = uint.Parse(line.Substring(7), CultureInfo.InvariantCulture);
                    else rows.Add(line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries));
                }
            }
            catch (IOException) { return EFactoryError.IOerror; }
            catch (FormatException) { return EFactoryError.Invalid_Parameter; }
            catch (OverflowException) { return EFactoryError.Invalid_Parameter; }
            if (entries < 2 || entries > 65536 || (colors != 1 && colors != 3) || rows.Count != entries) return EFactoryError.Invalid_Parameter;
            LUTInfo loaded = new LUTInfo();
            AllocLUT(ref loaded, entries, colors);
            for (uint c = 0; c < colors; c++)
            {
                int[] v = new int[entries];
                for (int i = 0; i < entries; i++)
                {
                    uint value;
                    if (rows[i].Length != colors + 1 || !uint.TryParse(rows[i][c + 1], NumberStyles.Integer, CultureInfo.InvariantCulture, out value))
                    {
                        J_Image_FreeLUT(ref loaded);
                        return EFactoryError.Invalid_Parameter;
                    }
                    v[i] = (int)Math.Min(value, entries - 1);
                }
                Marshal.Copy(v, 0, LutTable(loaded, c), v.Length);
            }
            lut = loaded;
            return EFactoryError.Success;
        }

        internal static EFactoryError ApplyLUT(ref ImageInfo image, LUTInfo lut)
        {
            PixelLayout l = Layout(image.PixelFormat);
            if (l == null || lut.LutR == IntPtr.Zero || lut.LUTEntries < 2) return EFactoryError.Invalid_Parameter;
            Img img = Read(image, l);
            if (img == null) return EFactoryError.Invalid_Parameter;
            uint[][] t = new uint[3][];
            // Read under the buffer lock: a camera's LUT may be freed by the program right after
            // it hands over a new one, while a frame is still being made.
            lock (allocations)
            {
                for (uint c = 0; c < 3; c++)
                {
                    IntPtr table = LutTable(lut, lut.Colors > 1 ? c : 0);
                    int size;
                    if (!allocations.TryGetValue(table, out size) || size < lut.LUTEntries * 4) return EFactoryError.Invalid_Parameter;
                    t[c] = ReadTable(table, lut.LUTEntries);
                }
            }
            int max = img.Max;
            long e = lut.LUTEntries - 1;
            for (int y = 0; y < img.H; y++)
                for (int x = 0; x < img.W; x++)
                    for (int k = 0; k < img.C; k++)
                    {
                        int i = (y * img.W + x) * img.C + k;
                        int c = img.C == 3 ? k : l.Kind == Kind.Bayer ? img.SiteColor(x, y) : 0;
                        long index = e == max ? img.D[i] : img.D[i] * e / max;
                        long v = e == max ? t[c][index] : t[c][index] * max / e;
                        img.D[i] = (ushort)Math.Min(v, max);
                    }
            Write(img, l, ref image);
            return EFactoryError.Success;
        }

        // op: 1 rotate 90 CW, 2 rotate 90 CCW, 3 rotate 180, 4 flip horizontally, 5 flip vertically.
        // A Bayer image keeps its data and gets the pattern its moved sites now form.
        internal static EFactoryError Transform(ref ImageInfo image, int op)
        {
            PixelLayout l = Layout(image.PixelFormat);
            if (l == null) return EFactoryError.Invalid_Parameter;
            Img src = Read(image, l);
            if (src == null) return EFactoryError.Invalid_Parameter;
            int w = src.W, h = src.H;
            bool swap = op == 1 || op == 2;
            Img dst = new Img(swap ? h : w, swap ? w : h, src.C, src.Depth);
            int C = src.C;
            for (int y = 0; y < dst.H; y++)
                for (int x = 0; x < dst.W; x++)
                {
                    int sx, sy;
                    Source(op, w, h, x, y, out sx, out sy);
                    int si = (sy * w + sx) * C, di = (y * dst.W + x) * C;
                    for (int k = 0; k < C; k++) dst.D[di + k] = src.D[si + k];
                }
            PixelLayout outLayout = l;
            if (l.Kind == Kind.Bayer)
            {
                char[] p = new char[4];
                for (int j = 0; j < 2; j++)
                    for (int i = 0; i < 2; i++)
                    {
                        int sx, sy;
                        Source(op, w, h, Math.Min(i, dst.W - 1), Math.Min(j, dst.H - 1), out sx, out sy);
                        p[j * 2 + i] = l.Pattern[(sy & 1) * 2 + (sx & 1)];
                    }
                outLayout = Find(Kind.Bayer, l.Depth, new string(p)) ?? l;
                dst.Pattern = outLayout.Pattern;
            }
            Write(dst, outLayout, ref image);
            return EFactoryError.Success;
        }

        // The source pixel of destination pixel (x, y) of op on a w x h image.
        static void Source(int op, int w, int h, int x, int y, out int sx, out int sy)
        {
            switch (op)
            {
                case 1: sx = y; sy = h - 1 - x; break;
                case 2: sx = w - 1 - y; sy = x; break;
                case 3: sx = w - 1 - x; sy = h - 1 - y; break;
                case 4: sx = w - 1 - x; sy = y; break;
                default: sx = x; sy = h - 1 - y; break;
            }
        }

        // ---- histogram and colour sums -----------------------------------------------------------

        internal static EFactoryError Histogram(ImageInfo image, RECT area, HistogramInfo hist)
        {
            PixelLayout l = Layout(image.PixelFormat);
            if (l == null || hist.HistR == IntPtr.Zero || hist.HistEntries == 0) return EFactoryError.Invalid_Parameter;
            Img img = Read(image, l);
            if (img == null) return EFactoryError.Invalid_Parameter;
            int[][] counts = new int[3][];
            for (int c = 0; c < 3; c++) counts[c] = new int[hist.HistEntries];
            long e = hist.HistEntries - 1, max = img.Max;
            int x0 = Math.Max(0, area.Left), y0 = Math.Max(0, area.Top), x1 = Math.Min(img.W, area.Right), y1 = Math.Min(img.H, area.Bottom);
            for (int y = y0; y < y1; y++)
                for (int x = x0; x < x1; x++)
                    for (int k = 0; k < img.C; k++)
                    {
                        int c = hist.Colors <= 1 ? 0 : img.C == 3 ? k : l.Kind == Kind.Bayer ? img.SiteColor(x, y) : 0;
                        counts[c][img.D[(y * img.W + x) * img.C + k] * e / max]++;
                    }
            Marshal.Copy(counts[0], 0, hist.HistR, counts[0].Length);
            if (hist.Colors > 1 && hist.HistG != IntPtr.Zero) Marshal.Copy(counts[1], 0, hist.HistG, counts[1].Length);
            if (hist.Colors > 1 && hist.HistB != IntPtr.Zero) Marshal.Copy(counts[2], 0, hist.HistB, counts[2].Length);
            return EFactoryError.Success;
        }

        // Mean R, G, B of an area (Bayer sites or colour pixels); null for a mono image.
        internal static double[] ColorMeans(ImageInfo image, int offX, int offY, int sizeX, int sizeY)
        {
            PixelLayout l = Layout(image.PixelFormat);
            if (l == null || l.Kind == Kind.Mono) return null;
            Img img = Read(image, l);
            if (img == null) return null;
            double[] sum = new double[3];
            long[] cnt = new long[3];
            int x0 = Math.Max(0, offX), y0 = Math.Max(0, offY);
            int x1 = Math.Min(img.W, offX + sizeX), y1 = Math.Min(img.H, offY + sizeY);
            for (int y = y0; y < y1; y++)
                for (int x = x0; x < x1; x++)
                    for (int k = 0; k < img.C; k++)
                    {
                        int c = img.C == 3 ? k : img.SiteColor(x, y);
                        sum[c] += img.D[(y * img.W + x) * img.C + k]; cnt[c]++;
                    }
            for (int c = 0; c < 3; c++) sum[c] = cnt[c] > 0 ? sum[c] / cnt[c] : 0;
            return sum;
        }

        // ---- files -----------------------------------------------------------------------

        // RAW is the pixel data as it is; the "with header" raw format puts a 40-byte header of the
        // stand-in's own in front: "ELVRAW1\0", header size, pixel format, width, height, data
        // size, a reserved word (all UInt32) and the timestamp (UInt64), little-endian.
        internal static EFactoryError Save(ImageInfo image, string fileName, ESaveFileFormat format, byte quality)
        {
            if (string.IsNullOrEmpty(fileName)) return EFactoryError.Invalid_FileName;
            if (image.ImageBuffer == IntPtr.Zero || image.ImageSize == 0) return EFactoryError.Invalid_Parameter;
            byte[] bytes;
            if (format == ESaveFileFormat.FILE_FORMAT_RAW || format == ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW)
            {
                byte[] data = new byte[image.ImageSize];
                Marshal.Copy(image.ImageBuffer, data, 0, data.Length);
                MemoryStream ms = new MemoryStream();
                BinaryWriter w = new BinaryWriter(ms);
                if (format == ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW)
                {
                    w.Write(new byte[] { (byte)'E', (byte)'L', (byte)'V', (byte)'R', (byte)'A', (byte)'W', (byte)'1', 0 });
                    w.Write(40u); w.Write((uint)image.PixelFormat); w.Write(image.SizeX); w.Write(image.SizeY);
                    w.Write(image.ImageSize); w.Write(0u); w.Write(image.TimeStamp);
                }
                w.Write(data);
                w.Flush();
                bytes = ms.ToArray();
            }
            else
            {
                PixelLayout l = Layout(image.PixelFormat);
                if (l == null) return EFactoryError.Invalid_Parameter;
                Img img = ToColor(image, l, EColorInterpolationAlgorithm.ciaBilinear, true, 4096, 4096, 4096);
                if (img == null) return EFactoryError.Invalid_Parameter;
                using (Bitmap bitmap = FromBGRA(ToBGRA(img), img.W, img.H, PixelFormat.Format24bppRgb))
                using (MemoryStream ms = new MemoryStream())
                {
                    if (format == ESaveFileFormat.FILE_FORMAT_JPG)
                    {
                        ImageCodecInfo codec = Array.Find(ImageCodecInfo.GetImageEncoders(), c => c.FormatID == ImageFormat.Jpeg.Guid);
                        EncoderParameters p = new EncoderParameters(1);
                        p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)Math.Max((byte)1, Math.Min(quality, (byte)100)));
                        bitmap.Save(ms, codec, p);
                    }
                    else bitmap.Save(ms, format == ESaveFileFormat.FILE_FORMAT_BMP ? ImageFormat.Bmp : ImageFormat.Tiff);
                    bytes = ms.ToArray();
                }
            }
            // Written through File so that paths work as the rest of the program's do.
            try { File.WriteAllBytes(fileName, bytes); }
            catch (Exception) { return EFactoryError.IOerror; }
            return EFactoryError.Success;
        }
    }
}
