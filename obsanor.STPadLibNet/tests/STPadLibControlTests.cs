/*
 * Checks the control end to end against pads configured through StandIn. The tests cover saving
 * and painting a dragged signature, erasing the control versus cancelling the signature, delivery
 * of every pad event to the control's handlers, two controls sharing one STPadLib, and error codes
 * from declined calls. PenControl's Drag and Painted draw strokes and read back the painted image.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Xunit;

namespace obsanor.STPadLibNet.Tests
{
    public class STPadLibControlTests
    {
        /// <summary>
        /// One horizontal stroke along y = 80, from x = 20 to x = 300, inside a 320 by 160 control.
        /// </summary>
        private static readonly Point[] Stroke = { new Point(20, 80), new Point(160, 80), new Point(300, 80) };

        /// <summary>
        /// Compares ARGB values rather than Color values, because Color equality also compares
        /// names and a named colour would not equal the same pixel read back. It returns at the
        /// first match, so a miss scans every pixel.
        /// </summary>
        private static bool HasColour(Bitmap bitmap, Color colour)
        {
            for (int y = 0; y < bitmap.Height; y++)
            {
                for (int x = 0; x < bitmap.Width; x++)
                {
                    if (bitmap.GetPixel(x, y).ToArgb() == colour.ToArgb())
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        [Fact]
        public void ACapturedSignatureIsSavedAndShownInThePenColour()
        {
            using (StandIn standIn = new StandIn(StandIn.SigmaVcom))
            using (PenControl pad = new PenControl(320, 160))
            {
                pad.ControlBackColor = Color.Yellow;
                pad.ControlPenColor = Color.Blue;
                pad.ControlPenWidth = 3;
                pad.DeviceSetComPort("all;");
                pad.DeviceOpen(0);
                pad.SignatureStart();

                pad.Drag(Stroke);

                Assert.Equal(4, pad.SignatureConfirm());
                string path = Path.Combine(standIn.Folder, "signature.png");
                // The signature is saved in red at width 4 with DontCrop. The file therefore keeps
                // the full 320 by 160 size and its own colours, while the control stays painted
                // blue on yellow.
                pad.SignatureSaveAsFileEx(path, 0, 0, 0, ImageFormat.Png, 4, Color.Red, SignatureImageFlag.DontCrop);
                using (Bitmap saved = new Bitmap(path))
                using (Bitmap painted = pad.Painted())
                {
                    Assert.Equal(new Size(320, 160), saved.Size);
                    // (160, 80) lies on the stroke and (160, 40) lies 40 pixels above it, so each
                    // image is checked for both ink and background.
                    Assert.Equal(Color.Red.ToArgb(), saved.GetPixel(160, 80).ToArgb());
                    Assert.Equal(Color.White.ToArgb(), saved.GetPixel(160, 40).ToArgb());
                    Assert.Equal(Color.Blue.ToArgb(), painted.GetPixel(160, 80).ToArgb());
                    Assert.Equal(Color.Yellow.ToArgb(), painted.GetPixel(160, 40).ToArgb());
                }

                // cropped to the strokes, with a pen width's margin around them
                using (Bitmap cropped = pad.SignatureSaveAsStreamEx(0, 0, 0, 4, Color.Red, SignatureImageFlag.None))
                {
                    // The stroke spans x 20 to 300, which is 281 pixels, and one row in y. A
                    // margin of 4 on each side gives 281 + 8 = 289 by 1 + 8 = 9.
                    Assert.Equal(new Size(289, 9), cropped.Size);
                }
                Assert.Contains("S0005 SignatureConfirm 4", standIn.Log);
            }
        }

        [Fact]
        public void EraseClearsTheControlAndCancelClearsTheSignature()
        {
            using (new StandIn(StandIn.DeltaUsb))
            using (PenControl pad = new PenControl(640, 400))
            {
                bool repaint = false;
                // The flag is cleared just before each action, so the assertion after it sees only
                // that action's repaint.
                pad.Invalidated += (sender, e) => repaint = true;
                pad.DeviceOpen(0);
                pad.SignatureStart();
                pad.Drag(Stroke);

                repaint = false;
                pad.ControlErase();
                Assert.True(repaint);
                using (Bitmap painted = pad.Painted())
                {
                    Assert.False(HasColour(painted, pad.ControlPenColor));
                }
                int left, top, right, bottom;
                pad.SignatureGetBounds(out left, out top, out right, out bottom, SignatureBoundsOption.DisplayRelative);
                // The signature survives ControlErase. Its display-relative bounds are twice the
                // stroke's control coordinates on this 640 by 400 control: 20→40, 300→600 and
                // 80→160.
                Assert.Equal(new[] { 40, 160, 600, 160 }, new[] { left, top, right, bottom });

                pad.Drag(Stroke);
                repaint = false;
                pad.SignatureCancel(EraseOption.Signature);
                Assert.True(repaint);
                using (Bitmap painted = pad.Painted())
                {
                    Assert.False(HasColour(painted, pad.ControlPenColor));
                }
                Assert.False(pad.SignatureState);
                // Once the signature is cancelled there are no bounds to read, and the call fails
                // with -10.
                Assert.Equal(-10, Assert.Throws<STPadException>(() => pad.SignatureGetBounds(out left, out top, out right, out bottom, SignatureBoundsOption.DisplayRelative)).ErrorCode);
            }
        }

        [Fact]
        public void EveryEventOfThePadReachesTheControlsHandlers()
        {
            using (StandIn standIn = new StandIn(StandIn.OmegaUsb))
            using (PenControl pad = new PenControl(640, 480))
            {
                List<string> received = new List<string>();
                // Every handler and every wait locks the list, so additions and reads never
                // overlap.
                pad.SignatureDataReceived += (sender, e) => { lock (received) received.Add("data " + e.pressure); };
                pad.SensorHotSpotPressed += (sender, e) => { lock (received) received.Add("hotspot " + e.hotSpotId); };
                pad.SensorTimeoutOccured += (sender, e) => { lock (received) received.Add("timeout " + e.pointsCount); };
                pad.DisplayScrollPosChanged += (sender, e) => { lock (received) received.Add("scroll " + e.xPos + " " + e.yPos); };
                pad.DeviceDisconnected += (sender, e) => { lock (received) received.Add((sender == pad) + " disconnected " + e.index); };
                pad.DeviceOpen(0);
                int hotSpot = pad.SensorAddHotSpot(500, 400, 100, 50);

                // (550, 420) falls inside the hotspot at 500, 400 sized 100 by 50, so the hotspot
                // entry comes first, before any signature starts.
                pad.Drag(new Point(550, 420));
                pad.SignatureStart();
                // The expected list shows these two points giving data 512 twice, followed by data
                // 0.
                pad.Drag(new Point(10, 10), new Point(20, 20));
                pad.SensorStartTimer(100, 100, TimerOption.CallEvent);
                // Waiting for the timeout before scrolling fixes the order of the last entries.
                Assert.True(StandIn.WaitFor(() => { lock (received) return received.Any(r => r.StartsWith("timeout")); }));
                pad.DisplaySetScrollPos(0, 30);
                // SetPads with no pads removes the open pad. The list then ends with a disconnect
                // of index 0 whose sender is the control itself.
                standIn.SetPads();

                Assert.True(StandIn.WaitFor(() => { lock (received) return received.Count == 7; }));
                Assert.Equal(new[] { "hotspot " + hotSpot, "data 512", "data 512", "data 0", "timeout 3", "scroll 0 30", "True disconnected 0" }, received);
            }
        }

        [Fact]
        public void ControlsSharingOneSTPadLibWorkOnOnePad()
        {
            using (StandIn standIn = new StandIn(StandIn.SigmaVcom))
            using (PenControl first = new PenControl(320, 160))
            using (PenControl second = new PenControl(320, 160))
            {
                STPadLib shared = new STPadLib();
                shared.DeviceSetComPort("all;");
                first.ControlSetSTPadLib(shared);
                // Both controls now work on the library created here, so the device opened through
                // the first control and the signature started through the second belong to the
                // same pad.
                second.ControlSetSTPadLib(shared);

                first.DeviceOpen(0);
                second.SignatureStart();
                second.Drag(Stroke);

                Assert.True(first.SignatureState);
                using (Bitmap painted = first.Painted())
                {
                    Assert.Equal(first.ControlPenColor.ToArgb(), painted.GetPixel(160, 80).ToArgb());
                }

                // a control that did not create the STPadLib leaves it working when it goes
                first.Dispose();
                Assert.Equal(4, second.SignatureConfirm());
                shared.DeviceClose(0);
                Assert.Equal("S0005 DeviceClose 0", standIn.Log.Last());
            }
        }

        [Fact]
        public void ACallThePadDeclinesRaisesSTPadException()
        {
            using (new StandIn(StandIn.AlphaUsb))
            using (PenControl pad = new PenControl(384, 683))
            {
                // Before DeviceOpen, the erase fails with -4, the code for no open device.
                Assert.Equal(-4, Assert.Throws<STPadException>(() => pad.DisplayErase()).ErrorCode);
                pad.DeviceOpen(0);

                STPadException declined = Assert.Throws<STPadException>(() => pad.RSASign(RSAScheme.PSS, HashValue.Hash1, SignFlag.None));

                Assert.Equal(-9, declined.ErrorCode);
                Assert.Equal("The function is not supported by this pad.", declined.Message);
            }
        }
    }
}
