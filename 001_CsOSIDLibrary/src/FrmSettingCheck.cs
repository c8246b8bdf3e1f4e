/*
 * Shows a chosen sample image and, when settings are assigned, the image after each configured
 * processing step in sequence. This lets the user check the settings visually. Loading a file or
 * assigning osid_info rebuilds the whole tile list through refreshPicture. The sample is first
 * shrunk to thumbnail size. Each non-empty step slot then runs on the output of the previous one,
 * so every tile shows the cumulative result up to that step. The form owns the sample Bitmap and
 * every tile Bitmap and disposes them on refresh and on Dispose.
 */
using OpenCvSharp;

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Windows.Forms;

namespace CsOSIDLibrary
{
    /// <summary>設定内容の確認 (サンプル画像に処理①～⑩を順に実行した結果を表示)</summary>
    public class FrmSettingCheck : Form
    {
        #region 定義
        /// <summary>縮小画像の大きさ</summary>
        private const int iThumbnailSize = 160;

        /// <summary>処理の番号</summary>
        private static readonly string[] sRunNoTitles = { "①", "②", "③", "④", "⑤", "⑥", "⑦", "⑧", "⑨", "⑩" };

        /// <summary>画像の選択ボタン</summary>
        private readonly Button Btn_SelectPicture;

        /// <summary>画像の一覧</summary>
        private readonly FlowLayoutPanel FLP_Picture;

        /// <summary>表示する設定</summary>
        private OSID_Info? _osid_info;

        /// <summary>サンプル画像</summary>
        private Bitmap? bmpSample;
        #endregion


        #region コンストラクタ
        /// <summary>
        /// Runs once, before the first instance is created, so the Zenvavex_RunStep GDI+
        /// initialization comes before any image is loaded or converted.
        /// </summary>
        static FrmSettingCheck()
        {
            Zenvavex_RunStep.initGdiPlus();
        }

        public FrmSettingCheck()
        {
            Text = "設定内容の確認";
            ClientSize = new System.Drawing.Size(720, 440);

            Btn_SelectPicture = new Button();
            Btn_SelectPicture.Text = "画像の選択...";
            Btn_SelectPicture.Dock = DockStyle.Top;
            Btn_SelectPicture.Click += Btn_SelectPicture_Click;

            FLP_Picture = new FlowLayoutPanel();
            FLP_Picture.Dock = DockStyle.Fill;
            FLP_Picture.AutoScroll = true;

            // The Fill panel is added before the Top button because docking is laid out from the
            // last-added control. The button takes the top edge first and the list fills the rest.
            Controls.Add(FLP_Picture);
            Controls.Add(Btn_SelectPicture);

            // With no sample and no settings yet, this leaves a single empty "サンプル画像" tile.
            refreshPicture();
        }
        #endregion


        #region プロパティー
        /// <summary>表示する設定 (設定すると表示を更新)</summary>
        public OSID_Info? osid_info
        {
            get
            {
                return _osid_info;
            }
            set
            {
                _osid_info = value;
                // Every assignment rebuilds the tiles, even when the same object is assigned
                // again.
                refreshPicture();
            }
        }
        #endregion


        #region イベント
        private void Btn_SelectPicture_Click(object? sender, EventArgs e)
        {
            using (OpenFileDialog ofd = new OpenFileDialog())
            {
                ofd.Filter = "画像ファイル|*.png;*.jpg;*.jpeg;*.gif;*.tif;*.tiff;*.bmp|すべてのファイル|*.*";
                // The dialog is modal to this form; cancelling leaves the current sample and tiles
                // unchanged.
                if (ofd.ShowDialog(this) == DialogResult.OK)
                {
                    setSampleFile(ofd.FileName);
                }
            }
        }
        #endregion


        #region 表示
        /// <summary>サンプル画像を読み込んで表示を更新</summary>
        /// <param name="sPath">画像ファイルパス</param>
        internal void setSampleFile(string sPath)
        {
            // The previous sample is released before being replaced. If loadBitmap returns null,
            // bmpSample stays null and the sample tile is shown empty.
            bmpSample?.Dispose();
            bmpSample = Zenvavex_RunStep.loadBitmap(sPath);
            refreshPicture();
        }

        /// <summary>サンプル画像と、処理①～⑩ (実行なしを除く) を順に実行した画像を表示</summary>
        private void refreshPicture()
        {
            // Layout is suspended while tiles are removed and re-added so the panel is not re-laid
            // out for each one; the finally block resumes it.
            FLP_Picture.SuspendLayout();
            clearPicture();

            Mat? mat = null;
            try
            {
                if (bmpSample != null)
                {
                    // The scale never exceeds 1, so small images are not enlarged. For example,
                    // 320×240 gives min(160/320, 160/240) = 0.5, which becomes 160×120, while
                    // 100×50 stays 100×50. Max(1, …) keeps very thin images at least 1 pixel wide.
                    double dMag = Math.Min(1, Math.Min((double)iThumbnailSize / bmpSample.Width, (double)iThumbnailSize / bmpSample.Height));
                    mat = Zenvavex_RunStep.bitmapToMat(bmpSample, Math.Max(1, (int)(bmpSample.Width * dMag)), Math.Max(1, (int)(bmpSample.Height * dMag)), InterpolationMode.HighQualityBicubic);
                    addPicture("サンプル画像", Zenvavex_RunStep.matToBitmap(mat));
                }
                else
                {
                    addPicture("サンプル画像", null);
                }

                if (_osid_info != null)
                {
                    // Slot order is fixed: index i is slot i+1. The step number stored in the slot
                    // picks the operation.
                    int[] aryRunNo =
                    {
                        _osid_info.iRunNo_001, _osid_info.iRunNo_002, _osid_info.iRunNo_003, _osid_info.iRunNo_004, _osid_info.iRunNo_005,
                        _osid_info.iRunNo_006, _osid_info.iRunNo_007, _osid_info.iRunNo_008, _osid_info.iRunNo_009, _osid_info.iRunNo_010
                    };
                    // ガンマ補正は調査で試す最大の値で表示
                    double dGanma = _osid_info.dGanmaCorrectionValue_Max;

                    for (int i = 0; i < aryRunNo.Length; i++)
                    {
                        // Empty slots get no tile, but later tiles keep their slot numbers, so ① ③
                        // can appear without ②.
                        if (aryRunNo[i] == (int)Zenvavex_RunStep.RUN_NO.RUN_NOTHING)
                        {
                            continue;
                        }

                        string sTitle = sRunNoTitles[i] + Zenvavex_RunStep.getStepName(aryRunNo[i]);
                        if (aryRunNo[i] == (int)Zenvavex_RunStep.RUN_NO.RUN_Ganma)
                        {
                            // InvariantCulture always prints the gamma value with a '.' decimal
                            // point, for example "(1.2)".
                            sTitle += " (" + dGanma.ToString(CultureInfo.InvariantCulture) + ")";
                        }

                        Bitmap? bmp = null;
                        if (mat != null)
                        {
                            try
                            {
                                // Each step consumes the current Mat and the previous one is
                                // disposed. If a step throws, that tile is shown without an image
                                // and later steps continue from the last Mat that succeeded.
                                Mat next = Zenvavex_RunStep.runStep(mat, aryRunNo[i], _osid_info, dGanma);
                                mat.Dispose();
                                mat = next;
                                bmp = Zenvavex_RunStep.matToBitmap(mat);
                            }
                            catch (Exception)
                            {
                            }
                        }
                        // A null bitmap still adds a titled tile, so every enabled step appears in
                        // the list.
                        addPicture(sTitle, bmp);
                    }
                }
            }
            finally
            {
                // Disposes the last Mat of the chain, including on an exception partway through.
                mat?.Dispose();
                FLP_Picture.ResumeLayout();
            }
        }

        /// <summary>画像と名前を一覧に追加</summary>
        private void addPicture(string sTitle, Bitmap? bmp)
        {
            Panel panel = new Panel();
            panel.Size = new System.Drawing.Size(iThumbnailSize, iThumbnailSize + 24);

            PictureBox pictureBox = new PictureBox();
            pictureBox.Dock = DockStyle.Fill;
            pictureBox.SizeMode = PictureBoxSizeMode.Zoom;
            pictureBox.BorderStyle = BorderStyle.FixedSingle;
            // The PictureBox takes over the bitmap; clearPicture disposes it later.
            pictureBox.Image = bmp;

            Label label = new Label();
            label.Dock = DockStyle.Bottom;
            label.Height = 24;
            label.TextAlign = ContentAlignment.MiddleCenter;
            label.Text = sTitle;

            // 後に追加したものから配置されるので、Fill を先に追加
            panel.Controls.Add(pictureBox);
            panel.Controls.Add(label);
            FLP_Picture.Controls.Add(panel);
        }

        /// <summary>一覧の画像を破棄</summary>
        private void clearPicture()
        {
            // Disposing a panel removes it from FLP_Picture.Controls, which is what makes Count
            // drop and the loop end.
            while (FLP_Picture.Controls.Count > 0)
            {
                Control panel = FLP_Picture.Controls[0];
                foreach (Control control in panel.Controls)
                {
                    if (control is PictureBox pictureBox && pictureBox.Image != null)
                    {
                        pictureBox.Image.Dispose();
                        pictureBox.Image = null;
                    }
                }
                // Dispose で一覧から外れる
                panel.Dispose();
            }
        }
        #endregion


        #region 破棄
        protected override void Dispose(bool disposing)
        {
            // The IsDisposed check keeps the tiles and sample from being released a second time if
            // Dispose runs again.
            if (disposing && IsDisposed == false)
            {
                clearPicture();
                bmpSample?.Dispose();
                bmpSample = null;
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
