using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;

namespace CsOSIDLibrary
{
    /// <summary>
    /// OSID_Option Lib用に用意した改行コードに対応したLINE単位に読み込むRead用関数!!
    /// エンコードは[既定ASCII]。UNICODEはダメ文字列途中にNULL文字が混入している場合がある
    /// </summary>
    class Zenvavex_ReadLineData : BinaryReader
    {
        private const byte   NewLine_CR             = 0x0D;
        private const byte   NewLine_LF             = 0x0A;
        
        char                _cbCommentChar          = (char)0x25;
        private Encoding    _encoding               = System.Text.Encoding.ASCII;
        #region プロパティー定義
        /// <summary>
        /// 改行コードに対応したLINE単位に読み込むRead用関数!!
        /// </summary>
        /// <param name="stream"></param>
        public Zenvavex_ReadLineData(Stream stream)
            : base(stream)
        {
        }

        public char cbCommentChar
        {
            set
            {
                _cbCommentChar = value;
            }
            get
            {
                return _cbCommentChar;
            }
        }
        /// <summary>
        /// エンコード
        /// </summary>
        public System.Text.Encoding encoding
        {
            set
            {
                _encoding = value;
            }
            get
            {
                return _encoding;
            }
        }
        #endregion
        /// <summary>
        /// 今の位置を起点に(初期は0)
        /// 一行EOLまで読み込み、
        /// CR,CRLF,LF対応Read()
        /// </summary>
        /// <returns></returns>
        public string ReadOneLine(bool bSkipCommentLine)
        {
            string sRet = "";

            bool       bRead = false;
            do
            {
                byte bytData;
                //======================
                // CR,CRLF,LF対応Read
                //======================
                byte[] bBuf = new byte[0];
                int iCount = 0;
                try
                {
                    bool bLoop = false;
                    do
                    {

                        if (BaseStream.Position + 1 >= BaseStream.Length)
                        {
                            break;
                        }
                        bytData = ReadByte();
                        if (bytData == NewLine_LF)
                        {
                            bLoop = true;
                        }
                        else if (bytData == NewLine_CR)
                        {
                            bytData = ReadByte();
                            bLoop = true;
                            if (bytData != NewLine_LF)
                            {
                                BaseStream.Seek(-1, SeekOrigin.Current);
                            }
                        }
                        if (!bLoop)
                        {
                            Array.Resize(ref bBuf, bBuf.Length + 1);
                            bBuf[iCount] = bytData;
                            iCount += 1;
                        }
                    } while (!bLoop);

                    sRet = this._encoding.GetString(bBuf);

                    if (!bSkipCommentLine || string.IsNullOrEmpty(sRet))
                    {
                        bRead = true;
                    }
                    else
                    {
                        if (bBuf[0] != _cbCommentChar)
                        {
                            bRead = true;
                        }
                    }
                }
                catch (Exception excp)
                {
                    System.Diagnostics.Trace.WriteLine("ReadOneLine Err." + excp.Message);
                }
            } while (!bRead);

            return sRet;
        }

        /// <summary>
        /// 今の位置より過去にサーチ
        /// 一行EOLまで読み込み、
        /// CR,CRLF,LF対応Read()
        /// </summary>
        /// <returns></returns>
        public string ReadBeforeOneLine(bool bSkipCommentLine)
        {
            string sRet = "";
            bool bRead = false;
            List<byte> bBuf = new List<byte>();

            do
            {
                //======================
                // CR,CRLF,LF対応Read
                //======================

                byte bytData;
                int iCount = 0;
                long iOffset = 0;
                bBuf.Clear();
                try
                {
                    iOffset -= 1;
                    bytData = ReferByte(iOffset);
                    switch (bytData)
                    {
                        case NewLine_LF:
                            bytData = ReferByte(iOffset - 1);
                            if (bytData == NewLine_CR)
                            {
                                iOffset -= 1;
                            }
                            break;
                        case NewLine_CR:
                            break;
                    }
                    while (true)
                    {
                        iOffset -= 1;
                        bytData = ReferByte(iOffset);
                        if (bytData == NewLine_LF)
                        {
                            iCount += 1;
                        }
                        else if (bytData == NewLine_CR)
                        {
                            bytData = ReferByte(iOffset - 1);
                            if (bytData == NewLine_LF)
                            {
                                iCount += 1;
                            }
                            else
                            {
                                iCount += 1;
                            }
                        }
                        else
                        {
                            bBuf.Insert(0, bytData);
                        }

                        if (iCount != 0)
                        {
                            break;
                        }
                    }
                }
                catch (Exception excp)
                {
                    System.Diagnostics.Trace.WriteLine("ReadBeforeOneLine Err." + excp.Message);
                }
                BaseStream.Seek(iOffset + 1, SeekOrigin.Current);

                sRet = this._encoding.GetString(bBuf.ToArray());
                if (!bSkipCommentLine || string.IsNullOrEmpty(sRet))
                {
                    bRead = true;
                }
                else
                {
                    if (sRet[0] != _cbCommentChar)
                    {
                        bRead = true;
                    }
                    else if (BaseStream.Position == 0)
                    {
                        bRead = true;
                    }
                }
            } while (!bRead);



            return sRet;
        }
        /// <summary>
        /// ストリームデータに影響を与えずに指定オフセットの1BYTEデータ取得する
        /// </summary>
        /// <param name="lOffset"></param>
        /// <returns></returns>
        private byte ReferByte(long lOffset)
        {
            long iCurrent = BaseStream.Position;
            BaseStream.Seek(lOffset, SeekOrigin.Current);
            byte bytData = ReadByte();
            BaseStream.Seek(iCurrent, SeekOrigin.Begin);

            return bytData;
        }
    }
}
