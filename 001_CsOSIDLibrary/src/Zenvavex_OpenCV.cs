/*
 * Declares the shared data types for image and video handling: a two-value enum, a list of codec
 * FourCC names, delegates for image-set notifications, an event argument type, and ViewInfo, which
 * carries one item's display target, file paths, bitmaps, video properties, capture areas and
 * frame lists. AreaInfo holds a rectangle with its byte data, and VideoInfo holds frame-rate and
 * frame-size values. The only behavior is ViewInfo raising its event and dropping its references
 * in Dispose.
 */
using System.Drawing.Imaging;

using System;
using System.Collections.Generic;
using System.Drawing;

namespace CsOSIDLibrary
{
    /// <summary>画像・動画表示情報の定義</summary>
    internal class Zenvavex_OpenCv
	{
		#region 定義
        internal enum MatStyle
		{
			MainMat,
			DestinationMat
		}

        /// <summary>動画書き込み用 FourCC</summary>
        internal enum fourCC
        {
            /// <summary>
            /// The values are list positions starting at MP42 = 0, not packed four-character codes.
            /// Only the member name carries the codec characters, and AVC, DIB and DVC have just
            /// three.
            /// </summary>
            MP42,
            IYUV,
            MJPG,
            M4S2,
            X264,
            MP43,
            MP4S,
            MP4V,
            MPG1,
            MPG2,
            MPG4,
            MSS1,
            MSS2,
            MSVC,
            JPEG,
            PIM1,
            WMV1,
            WMV2,
            WMV3,
            IYUB,
            IV50,
            IV41,
            IV32,
            AVC,
            CVID,
            DIB,
            DIV3,
            DIVX,
            DV25,
            DV50,
            DVC,
            WVC1,
            DVH1,
            DVSD,
            DVSL,
            H261,
            H263,
            H264,
            H265,
            HEVC,
            I420,
            DVHD,
            XVID
        }

        private const Int32 iErrRetryMaxCount = 10;

		/// <summary> 画像設定イベントハンドラー</summary>
		internal delegate void SetImageEventHandler(object sender);

		/// <summary> PictureBox 画像設定用デリゲート</summary>
		private delegate void SetImagePictureBox(ViewInfo viewinfo);
		#endregion


		#region SetImageイベントパラメーターのクラス
		/// <summary> SetImageイベントパラメーターのクラス</summary>
		internal class SetImageEventArgs : EventArgs
		{
			/// <summary> 画像情報</summary>
			public ViewInfo ViewInfo;
		}
		#endregion


		#region 画像情報
		/// <summary> 画像情報</summary>
		internal class ViewInfo: System.IDisposable
		{
			/// <summary> 番号</summary>
			internal int index;

			/// <summary> 表示先コントロール</summary>
			internal System.Windows.Forms.Control? control;

			/// <summary> ファイル完全パス名</summary>
			internal string? sFullPath;
			internal string? sReadFullPath;

			/// <summary> 書き込み先ファイルパス</summary>
			internal string? sWriteFullPath;

			/// <summary> ウィンドウタイトル</summary>
			internal string? sWindowTitle;

			/// <summary> 表示先 PictureBox</summary>
			internal System.Windows.Forms.PictureBox? pictureBox;

			/// <summary> 出力先 Mat 設定 true=使用する、false=使用しない</summary>
			internal bool bMatSetDst;

			/// <summary> アスペクト比</summary>
			internal int[]? Aspect;

			internal float fAspect;

            /// <summary>画像</summary>
            internal Bitmap? bmp;
            /// <summary>横一覧用画像</summary>
            internal Bitmap? bmp_H;
            /// <summary>縦一覧用画像</summary>
            internal Bitmap? bmp_V;
            /// <summary>ヒストグラム画像 (横)</summary>
            internal Bitmap? bmp_Histgram_H;
            /// <summary>ヒストグラム画像 (縦)</summary>
            internal Bitmap? bmp_Histgram_V;
            /// <summary>グレー画像 (横)</summary>
            internal Bitmap? bmp_Gray_H;
            /// <summary>グレー画像 (縦)</summary>
            internal Bitmap? bmp_Gray_V;

            /// <summary>動画情報</summary>
            internal VideoInfo videoInfo = new VideoInfo();

            /// <summary>取得領域一覧</summary>
            internal List<AreaInfo> getAreaList = new List<AreaInfo>();

            /// <summary>取得対象フレーム番号一覧</summary>
            internal List<int>  FrameList = new List<int>();

            internal List<int> deleteFrameList = new List<int>();

            /// <summary>
            /// Every new ViewInfo starts with H264.
            /// </summary>
            internal Zenvavex_OpenCv.fourCC iWriteFourCC = Zenvavex_OpenCv.fourCC.H264;

            /// <summary>中断フラグ</summary>
            internal bool bBreak;

            /// <summary>リサイズ グリッド数</summary>
            internal int iResizeGridCount;


            /// <summary>画像設定イベント</summary>
            internal event SetImageEventHandler? setImageEventHandler;

            /// <summary>画像設定イベントを発生させる</summary>
            internal void setIamge()
            {
                // Raises the event with this ViewInfo as sender, and does nothing when no handler
                // is attached.
                if (setImageEventHandler != null)
                {
                    setImageEventHandler.Invoke(this);
                }
            }

            /// <summary>
            /// Set by the first Dispose, so later calls do nothing.
            /// </summary>
            private bool _disposed;

            /// <summary>リソースを解放します</summary>
            public void Dispose()
            {
                Dispose(true);
            }

            /// <summary>リソースを解放します</summary>
            /// <param name="disposing">true=マネージ リソースを解放する</param>
            protected virtual void Dispose(Boolean disposing)
            {
                if (!this._disposed)
                {
                    if (disposing)
                    {
                        // Fields are set to null and lists are emptied. No Bitmap here has Dispose
                        // called on it, so whoever owns the bitmaps has to dispose them. After
                        // this call videoInfo and the three lists are null, and reading them
                        // throws NullReferenceException.
                        control = null;
                        sFullPath = null;
                        sWriteFullPath = null;
                        sWindowTitle = null;
                        pictureBox = null;
                        videoInfo = null;

                        Aspect = null;
                        bmp_H = null;
                        setImageEventHandler = null;

                        if (getAreaList != null)
                        {
                            getAreaList.Clear();
                            getAreaList = null;
                        }
                        if(FrameList != null)
                        {
                            FrameList.Clear();
                            FrameList = null;
                        }
                        if (deleteFrameList != null)
                        {
                            deleteFrameList.Clear();
                            deleteFrameList = null;
                        }
                    }

                    // Set even when disposing is false, so a second call never repeats the
                    // clean-up.
                    this._disposed = true;
                }
            }
        }

        /// <summary>取得領域情報</summary>
        internal class AreaInfo
        {
            /// <summary>領域</summary>
            internal Rectangle rectangle;
            /// <summary>元データの開始位置</summary>
            internal int iSourceStartDataPoint;
            /// <summary>データ</summary>
            internal byte[]? bData;
            /// <summary>比較データ</summary>
            internal byte[]? bComparisonData;
        }

        /// <summary>
        /// A plain field holder with no logic. Each field stays zero until something assigns it.
        /// </summary>
        internal class VideoInfo
		{
            /// <summary>
            /// Fps may be fractional. iFps is a separate integer field, and nothing in this class
            /// derives it from Fps.
            /// </summary>
            internal double Fps; //フレームレート
            internal int iFps; //整数のフレームレート
            internal int FrameCount; //総フレーム数
            internal int FrameWidth;
            internal int FrameHeight;
		}
        #endregion
    }




}
