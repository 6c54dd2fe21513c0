/*
 * Checks STPadLib on its own against pads configured through StandIn. The tests cover which pads a
 * port list counts, error codes from opening and closing, how new display stores are handed out
 * and reclaimed, and what slide-show and standby-image calls write to StandIn's log. They also
 * check the DeviceDisconnected event when an open pad is removed.
 */
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;

namespace obsanor.STPadLibNet.Tests
{
    public class STPadLibTests
    {
        [Fact]
        public void DeviceSetComPortDecidesWhichPadsAreCounted()
        {
            using (new StandIn(StandIn.AlphaUsb, StandIn.GammaVcom, StandIn.DeltaUsb, StandIn.SigmaVcom))
            {
                STPadLib padLib = new STPadLib();
                string serial;
                int type;

                // Of the four pads, only two are counted under "HID;"; index 1 is D0004, type 21,
                // with COM port 0.
                padLib.DeviceSetComPort("HID;");
                Assert.Equal(2, padLib.DeviceGetCount());
                padLib.DeviceGetInfo(out serial, out type, 1);
                Assert.Equal("D0004", serial);
                Assert.Equal(21, type);
                Assert.Equal(0, padLib.DeviceGetComPort(1));

                // "all;" counts the other two pads, with G0003 on COM port 3 first.
                padLib.DeviceSetComPort("all;");
                Assert.Equal(2, padLib.DeviceGetCount());
                padLib.DeviceGetInfo(out serial, out type, 0);
                Assert.Equal("G0003", serial);
                Assert.Equal("1.2.0", padLib.DeviceGetVersion(0));
                Assert.Equal(3, padLib.DeviceGetComPort(0));

                // Both entries together count all four pads.
                padLib.DeviceSetComPort("HID;all;");
                Assert.Equal(4, padLib.DeviceGetCount());

                // A list naming COM1 is declined with -8.
                Assert.Equal(-8, Assert.Throws<STPadException>(() => padLib.DeviceSetComPort("COM1;")).ErrorCode);
            }
        }

        [Fact]
        public void OpenAndCloseAnswerTheLibrarysErrors()
        {
            using (StandIn standIn = new StandIn(StandIn.OmegaUsb))
            {
                STPadLib padLib = new STPadLib();
                padLib.DeviceSetComPort("HID;");
                Assert.Equal(1, padLib.DeviceGetCount());

                // With one pad counted, index 1 is out of range (-3). Closing before any open
                // gives -4, and a second open gives -5.
                STPadException badIndex = Assert.Throws<STPadException>(() => padLib.DeviceOpen(1));
                Assert.Equal(-3, badIndex.ErrorCode);
                Assert.Equal("The device index is out of range.", badIndex.Message);

                STPadException notOpen = Assert.Throws<STPadException>(() => padLib.DeviceClose(0));
                Assert.Equal(-4, notOpen.ErrorCode);
                Assert.Equal("No device is open.", notOpen.Message);

                padLib.DeviceOpen(0);
                Assert.Equal(-5, Assert.Throws<STPadException>(() => padLib.DeviceOpen(0)).ErrorCode);
                padLib.DeviceClose(0);

                // Only the successful open and close reach the log, and the open is logged with
                // erase.
                Assert.Equal(new[] { "O0002 DeviceOpen 0 erase", "O0002 DeviceClose 0" }, standIn.Log);
            }
        }

        [Fact]
        public void StoresAreReservedUntilNoneIsFree()
        {
            using (new StandIn(StandIn.OmegaUsb))
            {
                STPadLib padLib = new STPadLib();
                padLib.DeviceGetCount();
                padLib.DeviceOpen(0);

                // Eleven requests for a new store: the first ten get stores 3 to 12, and the
                // eleventh gets 1.
                int[] targets = Enumerable.Range(0, 11).Select(i => (int)padLib.DisplaySetTarget(DisplayTarget.NewStandardStore)).ToArray();

                // an Omega pad has ten stores; then the background buffer answers
                Assert.Equal(Enumerable.Range(3, 10).Concat(new[] { 1 }), targets);

                // Closing and reopening the device hands out stores again from the first one,
                // Reserved1.
                padLib.DeviceClose(0);
                padLib.DeviceOpen(0);
                Assert.Equal(DisplayTarget.Reserved1, padLib.DisplaySetTarget(DisplayTarget.NewStandardStore));
            }
        }

        [Fact]
        public void SlideShowListsAndTheStandbyImageReachThePad()
        {
            using (StandIn standIn = new StandIn(StandIn.GammaVcom))
            {
                string image = Path.Combine(standIn.Folder, "slide.png");
                using (Bitmap slide = new Bitmap(800, 480))
                {
                    slide.Save(image);
                }

                STPadLib padLib = new STPadLib();
                padLib.DeviceSetComPort("all;");
                padLib.DeviceGetCount();
                padLib.DeviceOpen(0);
                DisplayTarget first = padLib.DisplaySetTarget(DisplayTarget.NewStandardStore);
                // The image goes into the first store, which the log records as target 3. The
                // second request is logged as -1 answered with 4.
                padLib.DisplaySetImageFromFile(0, 0, image);
                DisplayTarget second = padLib.DisplaySetTarget(DisplayTarget.NewStandardStore);

                // The slide list "-3;4;0" has three entries and the call returns 3; the durations
                // list reaches the log unchanged.
                Assert.Equal(3, padLib.DisplayConfigSlideShowEx("-3;4;0", "2000;1000"));
                using (Bitmap standby = new Bitmap(800, 480))
                {
                    padLib.DisplaySetStandbyImage(standby);
                }
                // Passing null clears the standby image, which the log records as none.
                padLib.DisplaySetStandbyImage(null);

                Assert.Equal(DisplayTarget.Reserved1, first);
                Assert.Equal(DisplayTarget.Reserved2, second);
                Assert.Equal(new[]
                {
                    "G0003 DisplaySetImageFromFile 3 0 0 \"" + image + "\"",
                    "G0003 DisplaySetTarget -1 -> 4",
                    "G0003 DisplayConfigSlideShowEx \"-3;4;0\" \"2000;1000\"",
                    "G0003 DisplaySetStandbyImage 800x480",
                    "G0003 DisplaySetStandbyImage none"
                }, standIn.Log.Skip(2));

                // a slide must be a reserved store, and an image file must be there
                Assert.Equal(-8, Assert.Throws<STPadException>(() => padLib.DisplayConfigSlideShow("5", 1000)).ErrorCode);
                Assert.Equal(-7, Assert.Throws<STPadException>(() => padLib.DisplaySetImageFromFile(0, 0, image + ".gone")).ErrorCode);
            }
        }

        [Fact]
        public void RemovingAnOpenPadFromTheDevicesFileRaisesDeviceDisconnected()
        {
            using (StandIn standIn = new StandIn(StandIn.AlphaUsb, StandIn.DeltaUsb))
            {
                STPadLib padLib = new STPadLib();
                ManualResetEventSlim disconnected = new ManualResetEventSlim();
                int index = -1;
                // The handler records the index before calling Set, so the code after the wait
                // sees it.
                padLib.DeviceDisconnected += (sender, e) => { index = e.index; disconnected.Set(); };
                padLib.DeviceGetCount();
                padLib.DeviceOpen(1);

                // Leaving only AlphaUsb in place removes the open pad at index 1.
                standIn.SetPads(StandIn.AlphaUsb);

                // Waits up to 5000 ms for the event.
                Assert.True(disconnected.Wait(5000));
                Assert.Equal(1, index);
                // After the disconnect a display call fails with -6, yet DeviceClose(1) is still
                // accepted.
                Assert.Equal(-6, Assert.Throws<STPadException>(() => padLib.DisplaySetTarget(DisplayTarget.NewStandardStore)).ErrorCode);
                padLib.DeviceClose(1);
            }
        }
    }
}
