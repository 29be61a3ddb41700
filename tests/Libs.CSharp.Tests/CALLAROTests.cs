using System;
using System.Drawing;
using System.IO;
using System.Threading;
using Xunit;

namespace Libs.CSharp.Tests
{
    // 064_CALLARO on 078_TalnezoXeneth, against the camera stand-in stubs/Xeneth.
    public class CALLAROTests
    {
        [Fact]
        public void Kamera_liefert_Bilder_und_fuehrt_Befehle_aus()
        {
            var cam = new CALLARO.CALLARO();
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            try
            {
                // The placeholder while the camera opens is black; a frame is a gradient one step a pixel.
                Bitmap bmp = null;
                for (int i = 0; i < 200 && (bmp == null || bmp.GetPixel(1, 0).R == bmp.GetPixel(0, 0).R); i++)
                {
                    Thread.Sleep(20);
                    if (cam.Aktualisieren())
                        bmp = cam.GetBitmap();
                }
                Assert.NotNull(bmp);
                Assert.Equal(new Size(320, 256), bmp.Size);
                Assert.Equal((bmp.GetPixel(0, 0).R + 1) % 256, bmp.GetPixel(1, 0).R);

                Assert.Equal("21", cam.MediaExecute("gettemperature=/"));
                Assert.Equal("false", cam.MediaExecute("gettemperature=1"));
                Assert.Equal("true", cam.MediaExecute("setintegrationtime=250"));
                // A generic set outside debug mode shows no message box that would hold the caller.
                var setzen = System.Threading.Tasks.Task.Run(() => cam.MediaExecute("setGain=2"));
                Assert.True(setzen.Wait(5000));
                Assert.Equal("True", setzen.Result);
                string settings = Path.Combine(dir, "cam.xcf");
                Assert.Equal("true", cam.MediaExecute("savesettings=" + settings));
                Assert.Contains("IntegrationTime=250", File.ReadAllText(settings));
                Assert.Contains("Gain=2", File.ReadAllText(settings));
                Assert.Equal("False", cam.MediaExecute("loadcalibrationpack=" + Path.Combine(dir, "fehlt.xca")));
                string bild = Path.Combine(dir, "bild.pgm");
                Assert.Equal("true", cam.MediaExecute("capture=" + bild));
                Assert.True(new FileInfo(bild).Length > 320 * 256);
            }
            finally
            {
                cam.Close();
                Directory.Delete(dir, true);
            }
            Assert.False(cam.Aktualisieren());

            // A camera that opens but does not start capturing is no camera, as one that does not open.
            Environment.SetEnvironmentVariable("XENETH_STARTFEHLER", "1");
            cam = new CALLARO.CALLARO();
            Thread.Sleep(500);
            Environment.SetEnvironmentVariable("XENETH_STARTFEHLER", null);
            Assert.False(cam.Aktualisieren());
            Assert.Null(cam.GetBitmap());
            cam.Close();
        }
    }
}
