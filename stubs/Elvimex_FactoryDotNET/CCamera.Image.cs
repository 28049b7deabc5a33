// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the image side of a
// simulated camera - acquisition (a moving test pattern of the camera's Width x Height in its
// PixelFormat, produced by a thread at AcquisitionFrameRate), display, zoom/pan, LUT/rotate/flip,
// white balance, last frame, saving and asynchronous recording in memory.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Threading;
using static Elvimex_FactoryDotNET.Elvimex_FactoryWrapper;

namespace Elvimex_FactoryDotNET
{
    public partial class CCamera
    {
        public enum AsyncImageRecordingMode { amList = 0, amCyclic = 1 }

        // ---- acquisition and display settings ------------------------------------------------

        [Category("GigE Image Acquisition"), Description("Frames to acquire; UInt32.MaxValue = continuous.")]
        public uint AcquisitionCount { get; set; } = uint.MaxValue;
        [Category("GigE Image Acquisition")]
        public uint AcquisitionBufferCount { get; set; } = 5;
        [Category("GigE Image Acquisition")]
        public bool EnableMulticasting { get; set; }
        [Category("GigE Image Acquisition")]
        public uint MulticastIPAddress { get; set; }
        [Category("GigE Image Acquisition")]
        public bool EnablePacketResend { get; set; } = true;
        [Category("GigE Image Acquisition")]
        public bool PassCorruptFrames { get; set; }
        [Category("GigE Image Acquisition")]
        public bool EnableWireSharkMode { get; set; }
        [Category("Camera configuration information (from XML-file)")]
        public uint ManifestEntrySelector { get; set; }
        [Category("Device Layer")]
        public bool SyncRemoteAndLocalDevices { get; set; }

        bool stretchLiveVideo, enableMouseZoom, enableMouseCursorDisplay;

        [Category("Image Display")]
        public bool StretchLiveVideo
        {
            get { return stretchLiveVideo; }
            set { stretchLiveVideo = value; ImageView v = view; if (v != null) { v.Stretch = value; v.ZoomReset(); } }
        }
        [Category("Image Display")]
        public bool RestoreLiveVideoWindow { get; set; }
        [Category("Image Display")]
        public bool SkipImageDisplayWhenBusy { get; set; }
        [Category("Image Display")]
        public bool EnableColorInterpolation { get; set; } = true;
        [Category("Image Display")]
        public EColorInterpolationAlgorithm ColorInterpolationAlgorithm { get; set; } = EColorInterpolationAlgorithm.ciaBilinear;
        [Category("Image Display")]
        public bool EnableMouseZoom
        {
            get { return enableMouseZoom; }
            set { enableMouseZoom = value; ImageView v = view; if (v != null) v.EnableMouseZoom = value; }
        }
        [Category("Image Display")]
        public bool EnableMouseCursorDisplay
        {
            get { return enableMouseCursorDisplay; }
            set { enableMouseCursorDisplay = value; ImageView v = view; if (v != null) v.EnableMouseCursorDisplay = value; }
        }
        [Category("Image Display")]
        public bool EnableDisplayDuringAcquisition { get; set; } = true;
        [Category("Image Display")]
        public EParallelProcessingMode ParallelProcessingMode { get; set; } = EParallelProcessingMode.Off;
        [Category("Image Display")]
        public bool EnableMultiSpectralDisplay { get; set; }

        // ---- image processing settings -------------------------------------------------------

        [Category("Image Display")]
        public bool RotateImage { get; set; }
        [Category("Image Display")]
        public ERotateType ImageRotateType { get; set; }
        [Category("Image Display")]
        public bool FlipImageHorizontally { get; set; }
        [Category("Image Display")]
        public bool FlipImageVertically { get; set; }
        [Category("Image Display")]
        public bool EnableLUT { get; set; }
        // An open camera has a LUT from the start: an identity table for its pixel format.
        LUTInfo lut;
        [Browsable(false)]
        public LUTInfo LUT
        {
            get
            {
                if (lut.LutR == IntPtr.Zero && IsOpen)
                {
                    CNode pf = GetNode("PixelFormat");
                    CNode.IEnumValue e = pf != null ? pf.Value as CNode.IEnumValue : null;
                    J_Image_MallocLUT(new ImageInfo { PixelFormat = e != null ? (EPixelFormatType)(uint)e.Value : EPixelFormatType.Mono8 }, ref lut);
                }
                return lut;
            }
            set { lut = value; }
        }

        // ---- state -------------------------------------------------------------------------

        readonly object frameLock = new object();
        Thread acquisitionThread;
        volatile bool stopRequested;
        readonly ManualResetEvent stopEvent = new ManualResetEvent(false);
        ImageView view;
        ImageInfo lastRaw, lastFrame, rawCopy, frameCopy;
        uint gainR = 4096, gainG = 4096, gainB = 4096;
        static readonly Stopwatch clock = Stopwatch.StartNew();

        // IsAcquisitionRunning, IsLastFrameAvailable, WindowHandle, TimeStamp, TimeStampPTP,
        // TickFrequency, FramesPerSecond, FramesDisplayedPerSecond and the two recording counters
        // are declared with the camera's state in CCamera.cs and set from here.

        // Copies of the last frame after LUT, rotation and flip, and of the last raw frame; each
        // read replaces the copy handed out before.
        [Browsable(false)]
        public ImageInfo LastFrameCopy { get { lock (frameLock) return CopyInto(ref frameCopy, lastFrame); } }
        [Browsable(false)]
        public ImageInfo LastRawFrameCopy { get { lock (frameLock) return CopyInto(ref rawCopy, lastRaw); } }

        static ImageInfo CopyInto(ref ImageInfo copy, ImageInfo source)
        {
            ImageOps.Free(copy.ImageBuffer);
            copy = source.ImageBuffer == IntPtr.Zero ? new ImageInfo() : ImageOps.Copy(source);
            return copy;
        }

        // ---- acquisition -------------------------------------------------------------------

        // Live video in the stand-in's own window; multicastIP 0 = no multicast (there is no
        // network here, the address only is kept).
        public EFactoryError StartImageAcquisition(bool showVideo, uint bufferCount, uint multicastIP)
        {
            if (multicastIP != 0) MulticastIPAddress = multicastIP;
            return StartAcquisition(showVideo, bufferCount, IntPtr.Zero);
        }

        // The same with the address as a plain Integer (the program passes 0 that way).
        public EFactoryError StartImageAcquisition(bool showVideo, uint bufferCount, int multicastIP)
        {
            return StartImageAcquisition(showVideo, bufferCount, unchecked((uint)multicastIP));
        }

        // Live video inside the window behind parentWindow.
        public EFactoryError StartImageAcquisition(bool showVideo, uint bufferCount, IntPtr parentWindow)
        {
            return StartAcquisition(showVideo, bufferCount, parentWindow);
        }

        EFactoryError StartAcquisition(bool showVideo, uint bufferCount, IntPtr parentWindow)
        {
            if (!IsOpen) return EFactoryError.Invalid_Handle;
            StopImageAcquisition();
            TickFrequency = 125000000UL;
            FrameSettings s = ReadFrameSettings();
            if (s == null) return EFactoryError.NotAvailable;
            if (bufferCount != 0) AcquisitionBufferCount = bufferCount;
            if (showVideo && EnableDisplayDuringAcquisition)
            {
                view = ImageView.Open(parentWindow, DisplayName, new RECT(0, 0, s.Width, s.Height));
                if (view == null) return EFactoryError.Invalid_Handle;
                view.Stretch = StretchLiveVideo;
                view.EnableMouseZoom = EnableMouseZoom;
                view.EnableMouseCursorDisplay = EnableMouseCursorDisplay;
                WindowHandle = view.Handle;
                IntPtr handle = view.Handle;
                view.CursorMoved = text => { ViewWindowInfo = text; RaiseViewWindowEvent(ViewWindowCursorEvent, handle); };
            }
            stopRequested = false;
            stopEvent.Reset();
            triggerEvent.Reset();
            uint count = AcquisitionCount;
            try
            {
                CNode mode = GetNode("AcquisitionMode");
                if (mode != null && mode.Value.ToString() == "SingleFrame") count = 1;
            }
            catch (Exception) { }
            SetAcquiring(true);
            acquisitionThread = new Thread(AcquisitionLoop) { IsBackground = true, Name = "Acquisition " + DisplayName };
            acquisitionThread.Start(count);
            return EFactoryError.Success;
        }

        // Stops the acquisition and closes the video window.
        public EFactoryError StopImageAcquisition()
        {
            Thread t = acquisitionThread;
            stopRequested = true;
            stopEvent.Set();
            if (t != null && t != Thread.CurrentThread) t.Join(2000);
            acquisitionThread = null;
            SetAcquiring(false);
            ImageView v = view;
            view = null;
            WindowHandle = IntPtr.Zero;
            if (v != null) v.CloseView();
            FramesPerSecond = FramesDisplayedPerSecond = 0;
            return EFactoryError.Success;
        }

        class FrameSettings
        {
            public int Width, Height, OffsetX, OffsetY, Pattern, Black;
            public ImageOps.PixelLayout Layout;
            public double FrameRate, Light;
            public bool Triggered, Signalled;
        }

        long NodeLong(string name, long fallback)
        {
            try
            {
                CNode n = GetNode(name);
                return n != null ? Convert.ToInt64(n.Value) : fallback;
            }
            catch (Exception) { return fallback; }
        }

        double NodeDouble(string name, double fallback)
        {
            try
            {
                CNode n = GetNode(name);
                return n != null ? Convert.ToDouble(n.Value) : fallback;
            }
            catch (Exception) { return fallback; }
        }

        // Whether the FrameStart value of a trigger feature is the given entry (read without
        // touching TriggerSelector, which the user may be changing).
        bool FrameStartIs(string feature, string entry)
        {
            CNode n = GetNode(feature);
            CNode.IEnumValue e = n != null ? n.FindEnumValue(entry, false) : null;
            if (e == null) return false;
            object v = n.ReadStored(n.SelectingNodeNames.Count > 0 ? feature + "[FrameStart]" : feature);
            return v is long && (long)v == e.Value;
        }

        // The camera's current Width, Height, offsets, PixelFormat, frame rate, test pattern,
        // light (ExposureTime against 10 ms, Gain in dB), BlackLevel and frame trigger; null when
        // the pixel format is one the stand-in cannot produce.
        FrameSettings ReadFrameSettings()
        {
            FrameSettings s = new FrameSettings();
            s.Width = (int)Math.Max(1, NodeLong("Width", 640));
            s.Height = (int)Math.Max(1, NodeLong("Height", 480));
            s.OffsetX = (int)NodeLong("OffsetX", 0);
            s.OffsetY = (int)NodeLong("OffsetY", 0);
            s.FrameRate = Math.Max(0.1, Math.Min(NodeDouble("AcquisitionFrameRate", 30), 1000));
            s.Light = Math.Max(0, NodeDouble("ExposureTime", 10000) / 10000 * Math.Pow(10, NodeDouble("Gain", 0) / 20));
            s.Black = (int)Math.Max(0, Math.Min(255, NodeLong("BlackLevel", 0)));
            s.Layout = ImageOps.Layout(EPixelFormatType.Mono8);
            try
            {
                CNode pf = GetNode("PixelFormat");
                CNode.IEnumValue e = pf != null ? pf.Value as CNode.IEnumValue : null;
                if (e != null) s.Layout = ImageOps.Layout((EPixelFormatType)(uint)e.Value);
                CNode tp = GetNode("TestPattern");
                if (tp != null) s.Pattern = Math.Max(0, Array.IndexOf(new[] { "Off", "GreyHorizontalRamp", "GreyVerticalRamp", "ColorBar" }, tp.Value.ToString()));
                s.Triggered = FrameStartIs("TriggerMode", "On") || ExposureModeTriggered();
                s.Signalled = FrameStartIs("TriggerSource", "Software") || FrameStartIs("TriggerSource", "Action1") || ExposureModeTriggered();
            }
            catch (Exception) { }
            return s.Layout != null ? s : null;
        }

        readonly AutoResetEvent triggerEvent = new AutoResetEvent(false);
        int converting;

        // TriggerSoftware with TriggerSelector at FrameStart (or without a selector) releases a
        // frame when the frame trigger is on with the source Software.
        void OnTriggerCommand(CNode command)
        {
            if (command.Name != "TriggerSoftware") return;
            CNode sel = GetNode("TriggerSelector");
            if ((sel == null || sel.Value.ToString() == "FrameStart") && FrameStartIs("TriggerSource", "Software")) triggerEvent.Set();
        }

        // An action command that reached this camera releases a frame when the frame trigger's
        // source is that action.
        void OnAction(SimState state, long action)
        {
            if (state == Item.State && FrameStartIs("TriggerSource", "Action" + action)) triggerEvent.Set();
        }

        // A camera without the SFNC trigger features is triggered by every ExposureMode but its
        // first (free-running) one, through the rise of SoftwareTrigger0 from 0.
        bool ExposureModeTriggered()
        {
            CNode mode = GetNode("ExposureMode");
            return GetNode("SoftwareTrigger0") != null && mode != null && mode.Value.ToString() != mode.EnumValues[0].Name;
        }

        long softwareTrigger0;

        void OnSoftwareTrigger0(SimState state, string name)
        {
            if (state != Item.State || name != "SoftwareTrigger0") return;
            long level = NodeLong(name, 0);
            if (level != 0 && softwareTrigger0 == 0 && ExposureModeTriggered()) triggerEvent.Set();
            softwareTrigger0 = level;
        }

        void AcquisitionLoop(object count)
        {
            uint toAcquire = (uint)count;
            long frame = 0;
            double due = clock.Elapsed.TotalSeconds, lastFrameTime = double.NaN, lastDisplayTime = double.NaN;
            int lastDisplayed = 0;
            while (!stopRequested)
            {
                FrameSettings s = ReadFrameSettings();
                if (s == null) break;
                if (!Item.State.Acquiring)
                {
                    // AcquisitionStop was executed: the camera sends nothing until AcquisitionStart.
                    stopEvent.WaitOne(50);
                    due = clock.Elapsed.TotalSeconds;
                    continue;
                }
                if (s.Triggered)
                {
                    // Frames come only with a software or action trigger; a hardware line never fires here.
                    if (!s.Signalled || WaitHandle.WaitAny(new WaitHandle[] { stopEvent, triggerEvent }, 100) != 1)
                    {
                        if (!s.Signalled) stopEvent.WaitOne(100);
                        due = clock.Elapsed.TotalSeconds;
                        continue;
                    }
                }
                else
                {
                    due += 1.0 / s.FrameRate;
                    double wait = due - clock.Elapsed.TotalSeconds;
                    if (wait > 0) stopEvent.WaitOne(TimeSpan.FromSeconds(wait));
                    else if (wait < -1) due = clock.Elapsed.TotalSeconds;
                }
                if (stopRequested) break;

                double now = clock.Elapsed.TotalSeconds;
                ImageInfo raw = ImageOps.TestFrame(s.Layout, s.Width, s.Height, s.OffsetX, s.OffsetY, frame, s.Pattern, s.Light, s.Black);
                raw.TimeStamp = (ulong)(now * TickFrequency);
                ImageInfo processed = Process(ImageOps.Copy(raw));
                lock (frameLock)
                {
                    ImageOps.Free(lastRaw.ImageBuffer);
                    ImageOps.Free(lastFrame.ImageBuffer);
                    lastRaw = raw;
                    lastFrame = processed;
                    TimeStamp = raw.TimeStamp;
                    TimeStampPTP = (ulong)((DateTime.UtcNow - new DateTime(1970, 1, 1)).Ticks * 100);
                    IsLastFrameAvailable = true;
                }
                Record(raw);
                if (!double.IsNaN(lastFrameTime))
                    FramesPerSecond = FramesPerSecond == 0 ? 1 / (now - lastFrameTime) : FramesPerSecond * 0.9 + 0.1 / (now - lastFrameTime);
                lastFrameTime = now;

                ImageView v = view;
                // The picture is made on a pool thread. A frame is not shown while the one before
                // is still being made, nor when the window still has one to draw and busy frames
                // are skipped, nor when it has more than two waiting.
                if (v != null && v.IsOpen && EnableDisplayDuringAcquisition && v.Pending <= (SkipImageDisplayWhenBusy ? 0 : 2)
                    && Interlocked.CompareExchange(ref converting, 1, 0) == 0)
                {
                    ImageInfo shown = ImageOps.Copy(processed);
                    ThreadPool.QueueUserWorkItem(_ =>
                    {
                        try
                        {
                            System.Drawing.Bitmap bitmap;
                            if (ImageOps.ToBitmap(shown, ColorInterpolationAlgorithm, EnableColorInterpolation, gainR, gainG, gainB, out bitmap) == EFactoryError.Success)
                                v.SetImage(bitmap);
                        }
                        finally
                        {
                            ImageOps.Free(shown.ImageBuffer);
                            Volatile.Write(ref converting, 0);
                        }
                    });
                }
                if (v != null && (double.IsNaN(lastDisplayTime) || now - lastDisplayTime >= 1))
                {
                    if (!double.IsNaN(lastDisplayTime)) FramesDisplayedPerSecond = (v.DisplayedFrames - lastDisplayed) / (now - lastDisplayTime);
                    lastDisplayed = v.DisplayedFrames;
                    lastDisplayTime = now;
                }
                else if (v == null) FramesDisplayedPerSecond = FramesPerSecond;

                frame++;
                if (toAcquire != uint.MaxValue && toAcquire != 0 && frame >= toAcquire) break;
            }
            SetAcquiring(false);
        }

        // The stream and the camera's own acquisition state (AcquisitionStart/Stop) go together.
        void SetAcquiring(bool on)
        {
            if (on == IsAcquisitionRunning) return;
            IsAcquisitionRunning = on;
            Item.State.Acquiring = on;
            if (map == null) return;
            if (on)
            {
                softwareTrigger0 = NodeLong("SoftwareTrigger0", 0);
                map.CommandExecuted += OnTriggerCommand;
                NodeMap.ActionReceived += OnAction;
                NodeMap.NodeChanged += OnSoftwareTrigger0;
            }
            else
            {
                map.CommandExecuted -= OnTriggerCommand;
                NodeMap.ActionReceived -= OnAction;
                NodeMap.NodeChanged -= OnSoftwareTrigger0;
            }
        }

        // The connection closes: acquisition and recording stop, the recorded images go.
        partial void OnClosing()
        {
            StopImageAcquisition();
            DeleteAsyncRecordedImages();
        }

        // LUT, rotation and flips in place, in the order the program applies them itself.
        ImageInfo Process(ImageInfo image)
        {
            LUTInfo lut = LUT;
            if (EnableLUT && lut.LutR != IntPtr.Zero) ImageOps.ApplyLUT(ref image, lut);
            if (RotateImage) J_Image_Rotate(ref image, ImageRotateType);
            if (FlipImageHorizontally) J_Image_Flip(ref image, EFlipType.Horizontal);
            if (FlipImageVertically) J_Image_Flip(ref image, EFlipType.Vertical);
            return image;
        }

        // ---- saving ------------------------------------------------------------------------

        // The last processed frame, colour-interpolated with the white-balance gains for the
        // picture formats, as it is for the raw formats.
        public EFactoryError SaveLastFrame(string fileName, ESaveFileFormat format, byte quality)
        {
            ImageInfo frame;
            lock (frameLock)
            {
                if (lastFrame.ImageBuffer == IntPtr.Zero) return EFactoryError.No_Data;
                frame = ImageOps.Copy(lastFrame);
            }
            try
            {
                if (format == ESaveFileFormat.FILE_FORMAT_RAW || format == ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW)
                    return ImageOps.Save(frame, fileName, format, quality);
                ImageInfo color = new ImageInfo();
                EFactoryError err = EnableColorInterpolation
                    ? ImageOps.ToImage(frame, ref color, ColorInterpolationAlgorithm, gainR, gainG, gainB)
                    : ImageOps.ToImage(frame, ref color, ColorInterpolationAlgorithm, 4096, 4096, 4096);
                if (err == EFactoryError.Success) err = ImageOps.Save(color, fileName, format, quality);
                ImageOps.Free(color.ImageBuffer);
                return err;
            }
            finally { ImageOps.Free(frame.ImageBuffer); }
        }

        // ---- white balance -------------------------------------------------------------------

        // Gains in 1/4096 (4096 = 1.0).
        public void GetGain(ref uint red, ref uint green, ref uint blue)
        {
            red = gainR; green = gainG; blue = gainB;
        }

        public void SetGain(uint red, uint green, uint blue)
        {
            gainR = red; gainG = green; gainB = blue;
        }

        // Gains that make the mean R, G and B of the area equal, green kept at 1.0; taken from the
        // last raw frame, or from one frame grabbed now when none is there.
        public EFactoryError ExecuteWhiteBalance(int offsetX, int offsetY, int sizeX, int sizeY)
        {
            double[] means;
            lock (frameLock) means = lastRaw.ImageBuffer != IntPtr.Zero ? ImageOps.ColorMeans(lastRaw, offsetX, offsetY, sizeX, sizeY) : null;
            if (means == null && !IsAcquisitionRunning)
            {
                FrameSettings s = ReadFrameSettings();
                if (s == null) return EFactoryError.NotAvailable;
                ImageInfo frame = ImageOps.TestFrame(s.Layout, s.Width, s.Height, s.OffsetX, s.OffsetY, 0);
                means = ImageOps.ColorMeans(frame, offsetX, offsetY, sizeX, sizeY);
                ImageOps.Free(frame.ImageBuffer);
            }
            if (means == null || means[0] <= 0 || means[1] <= 0 || means[2] <= 0) return EFactoryError.NotAvailable;
            gainR = (uint)Math.Min(65535, Math.Round(4096 * means[1] / means[0]));
            gainG = 4096;
            gainB = (uint)Math.Min(65535, Math.Round(4096 * means[1] / means[2]));
            return EFactoryError.Success;
        }

        // ---- zoom and pan of the video window --------------------------------------------------

        // The event code of ViewWindowEventDelegate when the cursor moved over the live video with
        // EnableMouseCursorDisplay on; ViewWindowInfo then tells what is under it.
        public const int ViewWindowCursorEvent = 1;
        [Browsable(false)]
        public string ViewWindowInfo { get; private set; } = "";

        void OnView(Action<ImageView> a) { ImageView v = view; if (v != null) a(v); }

        public void ZoomIn() { ZoomIn(1); }
        public void ZoomIn(int step) { OnView(v => v.Zoom(step)); }
        public void ZoomOut() { ZoomOut(1); }
        public void ZoomOut(int step) { OnView(v => v.Zoom(-step)); }
        public void ZoomReset() { OnView(v => v.ZoomReset()); }
        public void NavigateLeftUp() { NavigateLeftUp(1); }
        public void NavigateLeftUp(int step) { OnView(v => v.Navigate(-1, -1, step)); }
        public void NavigateUp() { NavigateUp(1); }
        public void NavigateUp(int step) { OnView(v => v.Navigate(0, -1, step)); }
        public void NavigateRightUp() { NavigateRightUp(1); }
        public void NavigateRightUp(int step) { OnView(v => v.Navigate(1, -1, step)); }
        public void NavigateLeft() { NavigateLeft(1); }
        public void NavigateLeft(int step) { OnView(v => v.Navigate(-1, 0, step)); }
        public void NavigateRight() { NavigateRight(1); }
        public void NavigateRight(int step) { OnView(v => v.Navigate(1, 0, step)); }
        public void NavigateLeftDown() { NavigateLeftDown(1); }
        public void NavigateLeftDown(int step) { OnView(v => v.Navigate(-1, 1, step)); }
        public void NavigateDown() { NavigateDown(1); }
        public void NavigateDown(int step) { OnView(v => v.Navigate(0, 1, step)); }
        public void NavigateRightDown() { NavigateRightDown(1); }
        public void NavigateRightDown(int step) { OnView(v => v.Navigate(1, 1, step)); }
        public void NavigateCenter() { OnView(v => v.NavigateCenter()); }

        // ---- asynchronous image recording in memory ----------------------------------------------

        readonly List<ImageInfo> recorded = new List<ImageInfo>();
        uint recordCount, recordSkip, skipped;
        AsyncImageRecordingMode recordMode;


        // Starts keeping raw frames in memory: every (skipCount + 1)th frame, up to count frames;
        // amList stops when count are kept, amCyclic keeps the latest count until stopped. Earlier
        // recorded images are dropped.
        public EFactoryError StartAsyncImageRecording(uint count, AsyncImageRecordingMode mode, uint skipCount)
        {
            if (count == 0) return EFactoryError.Invalid_Parameter;
            DeleteAsyncRecordedImages();
            lock (recorded)
            {
                recordCount = count;
                recordMode = mode;
                recordSkip = skipCount;
                skipped = skipCount;
                IsAsyncImageRecordingRunning = true;
            }
            return EFactoryError.Success;
        }

        public EFactoryError StopAsyncImageRecording()
        {
            IsAsyncImageRecordingRunning = false;
            return EFactoryError.Success;
        }

        public EFactoryError DeleteAsyncRecordedImages()
        {
            lock (recorded)
            {
                IsAsyncImageRecordingRunning = false;
                foreach (ImageInfo i in recorded) ImageOps.Free(i.ImageBuffer);
                recorded.Clear();
                TotalAsyncImagesRecordedCount = 0;
            }
            return EFactoryError.Success;
        }

        // The recorded frames, oldest first; the buffers stay the camera's.
        public List<ImageInfo> GetAsyncRecordedImages()
        {
            lock (recorded) return new List<ImageInfo>(recorded);
        }

        void Record(ImageInfo raw)
        {
            if (!IsAsyncImageRecordingRunning) return;
            lock (recorded)
            {
                if (!IsAsyncImageRecordingRunning) return;
                if (skipped < recordSkip) { skipped++; return; }
                skipped = 0;
                if (recorded.Count >= recordCount)
                {
                    ImageOps.Free(recorded[0].ImageBuffer);
                    recorded.RemoveAt(0);
                }
                recorded.Add(ImageOps.Copy(raw));
                TotalAsyncImagesRecordedCount = recorded.Count;
                if (recordMode == AsyncImageRecordingMode.amList && recorded.Count >= recordCount) IsAsyncImageRecordingRunning = false;
            }
        }
    }
}
