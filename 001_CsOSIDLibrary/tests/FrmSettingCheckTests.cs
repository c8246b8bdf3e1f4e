/*
 * Saves a small solid-colour JPEG, loads it into the settings-check form, and sets a run list
 * where only steps 1 and 3 are nonzero. It then checks that the form shows a labelled thumbnail
 * for the sample and one for each nonzero step, in order, and that the last thumbnail is inverted
 * gray. AllControls walks the control tree depth-first, so thumbnail panels are found at any
 * nesting level.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace CsOSIDLibrary.Tests
{
    public class FrmSettingCheckTests
    {
        private static IEnumerable<Control> AllControls(Control parent)
        {
            foreach (Control control in parent.Controls)
            {
                yield return control;
                foreach (Control child in AllControls(control))
                {
                    yield return child;
                }
            }
        }

        [Fact]
        public void osid_info_ShowsAThumbnailAfterEachConfiguredStep()
        {
            string sPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".jpg");
            using (Bitmap bmp = new Bitmap(64, 48))
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.FromArgb(200, 100, 50));
                bmp.Save(sPath, ImageFormat.Jpeg);
            }

            using (FrmSettingCheck frm = new FrmSettingCheck())
            {
                frm.setSampleFile(sPath);
                frm.osid_info = new OSID_Info
                {
                    iRunNo_001 = 1, iRunNo_002 = 0, iRunNo_003 = 4, iRunNo_004 = 0, iRunNo_005 = 0,
                    iRunNo_006 = 0, iRunNo_007 = 0, iRunNo_008 = 0, iRunNo_009 = 0, iRunNo_010 = 0
                };

                // A thumbnail item is any control that directly holds a PictureBox; each item must
                // also hold exactly one Label.
                List<Control> items = AllControls(frm).Where(c => c.Controls.OfType<PictureBox>().Any()).ToList();
                // Steps whose number is 0 get no thumbnail, and each label starts with the circled
                // position of its step.
                Assert.Equal(new[] { "サンプル画像", "①グレースケール", "③ビット反転" }, items.Select(c => c.Controls.OfType<Label>().Single().Text));
                Image[] images = items.Select(c => c.Controls.OfType<PictureBox>().Single().Image).ToArray();
                Assert.All(images, Assert.NotNull);

                // グレースケールの後にビット反転: 255 - 灰色 (BT.601 で 124)
                Color pixel = ((Bitmap)images[2]).GetPixel(30, 20);
                // The range around 255 − 124 = 131 allows for JPEG error; R equal to B shows that
                // the pixel stayed gray.
                Assert.InRange(pixel.R, 128, 134);
                Assert.Equal(pixel.R, pixel.B);
            }
            File.Delete(sPath);
        }
    }
}
