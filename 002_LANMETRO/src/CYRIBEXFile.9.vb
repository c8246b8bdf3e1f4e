' Copies a source file to one or more destinations in chunks, using asynchronous stream reads and
' writes that chain through callbacks. With a single destination the chain is EndReadCallback,
' then EndWriteCallback, then a new BeginRead. With several destinations it is EndReadsCallback,
' then EndWritesCallback, then a new BeginRead. One CYRIBEX_CopyFileInfo record travels as
' AsyncState through every step and holds the shared buffer, the last read size, the running
' offset and all the streams. After each chunk a progress event is raised and any bound form
' control is updated. End of file, a failed verify, an exception or a stop request all route to
' EndReadWriteCallback, which closes the streams, copies file metadata, raises the end event and
' clears the running flag.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class CYRIBEXFile
	Implements IDisposable

	Partial Public Class CYRIBEXCopyFile
		Implements IDisposable
		'PrivateÉÏ¬ðÌ«³§Ü¡PrivateÉæÌ³§ÜÙÎãÑ³È¬ðß¡º§ÙÅÛ¨æºáÌ²Ã§ÜÙÊÛ±ÕÍ

        '¥Í§á»¥¤ÓÇÓ¡ÈÜ£ÎÊÛÐÊÊÏÂ¡Î

        'Í³·°Ï²ÔÆ¤Æ°ªÎº§ÙÅÛ¨æºáÌªÍß¤³Ü¿Í¬ðß¡
        '±ÎÄÕ»§ßʧÜÇÓ¡ÈÛÐÊÉª»§ ¤Ì¤Ã°ª·ïÛÐÊÉ¢Û³Ò±Í£Î
        Private Sub EndReadCallback(ByVal Ar As System.IAsyncResult)
			' IsError means "stop the chain and finish", not only failure: a zero-byte read sets
			' it while EndTypeStyle stays NoErr.
			Dim IsError As Boolean = False
			Dim ClsDef_Info As CYRIBEX_CopyFileInfo = Nothing
			'Io­Ïºý°¡Ó«Ö§ëî­çïÙÛéÖÓ¡ÜªÛÐÊÉ³ÄÅÞ°ÀÊÉª»§
			Dim EndTypeStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
			Try
				' The shared copy record comes back through AsyncState; if the cast throws,
				' ClsDef_Info stays Nothing and the finish handler is called with Nothing.
				ClsDef_Info = CType(Ar.AsyncState, CYRIBEX_CopyFileInfo)
				'TtÉª»§ÊßÞ±ÆüÊÐÒÝ×
				ClsDef_Info.Lng_ReadSize = ClsDef_Info.FS_Source.EndRead(Ar)

				Try
					'Tt¤ÖÒÜÆùÛÐÊÉª³ì±´êÐÓ¾°Äí¤í¤Ã°ªÏÐÆéÉª»§
					If ClsDef_Info.Lng_ReadSize = 0 Then
						IsError = True
						Exit Try
					End If
					'TtÆ°Í¤ÓºÌ°Ïâ¤ìî­çïÉª»§
					'TtÆ°Í¤ÓºÌÊÏÑÖÉª»§ Ã§Ó¡­ÂªÖÏÊÛÐÊÌªÙÅÛ¨æºá
					'TÆ°Í¤ÓºÌÖ§ëî­çïÊßÞ±Æüê³ì±Ê¢ÐÆª»§ ê³ì±ÅÝÏ¢ÐÆÓ¶
					With ClsDef_Info
						' The write stream must exist, and the read-back stream must also exist
						' when BlnCls_CopyCompare is set. Only Lng_ReadSize bytes of DataBuff are
						' then written, so a final 300-byte chunk writes 300 bytes even if the
						' buffer holds 4096. On success the pending write owns the record and
						' EndWriteCallback continues the chain.
						If .FS_Destination Is Nothing Then
							IsError = True
							EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
							Exit Try
						ElseIf BlnCls_CopyCompare Then
							If .FS_DestinationRead Is Nothing Then
								IsError = True
								EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
								Exit Try
							End If
						End If
						'TtÆ°Í¤ÓºÌÊÊì±Ê¢ÐÆüê³ì±Ê¢¡Ï³ÛÐÆÚçï×Ë×í»ª Í³×òïô¥Í§Ê²Ð¡
						.FS_Destination.BeginWrite(.DataBuff, 0, CType(.Lng_ReadSize, Integer),
							New System.AsyncCallback(AddressOf EndWriteCallback), ClsDef_Info)
					End With

				Catch ex As Exception
					'TtÏâÞ¿ÍøÆÂï×¿·£Î×¾
					IsError = True
					EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
				End Try
			Catch ex As Exception
				'TtÏâÞ¿ÍøÆÂï×¿·£Î×¾
				IsError = True
				EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
			Finally
				' Finish only when stopping: after a successful BeginWrite, closing the streams
				' here would pull them out from under the pending write.
				If IsError = True Then
					EndReadWriteCallback(ClsDef_Info, EndTypeStyle)
				End If
			End Try
		End Sub


		'TÝí°ÀØî­çïÍß¤³Ü¿Í¬ðß¡
		'TÝí°ÀÉª»§Ì©³§ÜÙÎãî­çïËÝÙÎãÆâÓ ÎÝÆÏìÖÉª»§Ì©Í³·°Ï²Ôº§ÉÅÖ§ëî­çïÉª»§Æâ°¡Ë¬ÞÆ·ÍßÊïÃªÐÒÏº
		Private Sub EndReadsCallback(ByVal Ar As System.IAsyncResult)
			' Same stop-versus-error convention as EndReadCallback: a zero read finishes with
			' NoErr.
			Dim IsError As Boolean = False
			Dim ClsDef_Info As CYRIBEX_CopyFileInfo = Nothing
			'Io­Ïºý°¡Ó«Ö§ëî­çïÙÛéÖÓ¡ÜªÛÐÊÉ³ÄÅÞ°ÀÊÉª»§
			Dim EndTypeStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
			Try
				ClsDef_Info = CType(Ar.AsyncState, CYRIBEX_CopyFileInfo)
				'TtÉª»§ÊßÞ±ÆüÊÐÒÝ×
				ClsDef_Info.Lng_ReadSize = ClsDef_Info.FS_Source.EndRead(Ar)

				Try
					'Tt¤ÖÒÜÆùÛÐÊÉª³ì±´êÐÓ¾°Äí¤í¤Ã°ªÏÐÆéÉª»§
					If ClsDef_Info.Lng_ReadSize = 0 Then
						IsError = True
						Exit Try
					End If
					'Ttî­çïÝÅÃñì©ï²Øº§ÙÅÛ¨æºá
					With ClsDef_Info
						'Ttî­çïÝÅÃñì©ï²Øº§ÙÅÛ¨æºá
						Dim Int32_BuffOfs As Integer = CType(.Lng_ReadSize, Integer)
						'TtÏ²Ô¤Þ´Íß¤³Ü¿Í¬ðß¡º§ÉÅÖÉª»§ãÒßÖÏê ÇÓ¡ÈÜÃÆÐ¡ÎÊÙÎãÑ³È ÊÑ·Ø
						For MorLoop As Integer = 1 To (.FS_Destinations.Length - 1)
							' A missing stream marks only that destination as not copied, but it
							' sets IsError, so the index 0 write is skipped and the whole copy
							' finishes.
							If .FS_Destinations(MorLoop) IsNot Nothing Then
								Try
									'Ttî­çïÊÐÒÝ×º§ÙÅÛ¨æºáÌÏâÞ¿Í ÇÓ¡ÈÜÃÆÐÆÜ×É£Ê¢
									.FS_Destinations(MorLoop).Write(.DataBuff, 0, Int32_BuffOfs)
									' Verify step: Flush(True) pushes the data to disk, then the
									' same number of bytes is read back from the matching read
									' stream and compared with DataBuff.
									If .CopyCompare = True Then
										.FS_Destinations(MorLoop).Flush(True)
										Dim destinitionBuf As Byte() = New Byte(Int32_BuffOfs - 1) {}
										'TÝí°ÀÉª»§£Î×¾Ê²Ð¡ëî­çïÆâ°¡ÛéÖÓ¡Úªê³ì±Ê¢ÐÙÎãÙÅÛ¨æºá Ä¤Ä§£Ê¦²Óç³ì±Ê¢ÐÓ¾°Ô£Ï¢ÐÆâº¥Í§ÀÐ
										Dim int32TEMP As Integer =
											.FS_DestinationReads(MorLoop).Read(destinitionBuf, 0, destinitionBuf.Length)
										' A short read-back counts as a failed verify; the GoTo
										' skips the remaining destinations and the index 0 write.
										If int32TEMP <> .Lng_ReadSize Then
											IsError = True
											EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
											GoTo ExitCopy
										Else
											' On a byte mismatch, every destination is marked not
											' copied, not just the one that failed.
											If memcmp(destinitionBuf, .DataBuff, New UIntPtr(CType(int32TEMP, UInteger))) <> 0 Then
												Dim FileCopyStyleCount As Integer = 0
												FileCopyStyleCount = 0
												Dim FileCopyStyleCount_End As Integer = .CopyErrorStyle.Length - 1

												For FileCopyStyleCount = 0 To FileCopyStyleCount_End
													.CopyErrorStyle(FileCopyStyleCount) =
														CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
												Next
												IsError = True
												EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
												GoTo ExitCopy
											End If
										End If
									End If
								Catch ex As Exception
									' An exception on one destination marks only that index and
									' the loop moves on. IsError still blocks the index 0 write,
									' so the copy ends after the loop.
									.CopyErrorStyle(MorLoop) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
									IsError = True
									EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
									Continue For
								End Try
							Else
								'Ûå²Ò±»§ßÊÌä´
								'£Ü¿£Ï¸Ç§÷Üí»§ÅÊ¹¿£Ï¸Ê¦Ñ±»§ß
								.CopyErrorStyle(MorLoop) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
								IsError = True
								EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
							End If
						Next

						'Ttî­çïÝÅÃñì©ï²Øº§ÙÅÛ¨æºámÎÊ²»§ßÊÉª»§¤Í¤³¤ÂÉª»§ ¤í¤Ã°ªÏÐÒòÍÙÎãÌÑÊÊÙÙÔÆéÉª»§
						Try
							' The asynchronous write to index 0 starts only if every other
							' destination succeeded; otherwise the Finally block ends the copy.
							If IsError = False Then
								.FS_Destinations(0).BeginWrite(.DataBuff, 0, Int32_BuffOfs,
									New System.AsyncCallback(AddressOf EndWritesCallback), ClsDef_Info)
							End If
						Catch ex As Exception
							' If BeginWrite throws, only destination 0 is marked; the other
							' indexes keep their status.
							.CopyErrorStyle(0) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
							IsError = True
							EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
						End Try
					End With
' Jump target for verify failures. It lies inside the outer Try, so the Finally block still calls
' the finish handler.
ExitCopy:
				Catch ex As Exception
					IsError = True
					EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop

				End Try
			Catch ex As Exception
				'ÆüÜñ¤ÏÓª
				With ClsDef_Info
					' When the record cannot even be read back, every destination is marked not
					' copied.
					For FileCopyStyleCount As Integer = 0 To (.CopyErrorStyle.Length - 1)
						.CopyErrorStyle(FileCopyStyleCount) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
					Next
				End With
				IsError = True
				EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
			Finally
				If IsError = True Then
					EndReadWriteCallback(ClsDef_Info, EndTypeStyle)
				End If
			End Try
		End Sub

		'Î×Ê§Ê²Ì©ÜÐØî­çïÀèÖàÍß¤³Ü¿Í¬ðß¡
		Private Sub EndWriteCallback(ByVal Ar As System.IAsyncResult)
			' Same stop-versus-error convention as the read callbacks.
			Dim IsError As Boolean = False
			Dim ClsDef_Info As CYRIBEX_CopyFileInfo = Nothing
			'Io­Ïºý°¡Ó«Ö§ëî­çïÙÛéÖÓ¡ÜªÛÐÊÉ³ÄÅÞ°ÀÊÉª»§
			Dim EndTypeStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
			Try
				ClsDef_Info = CType(Ar.AsyncState, CYRIBEX_CopyFileInfo)
				'TtÎ×Ê§Ê²Ì©ÜÐ·ï×îï»ÒÃ
				ClsDef_Info.FS_Destination.EndWrite(Ar)
				'Tt£Ò£Ö²»§ßÉÝ­Î»§Ï¢ÐÆÊÊ©£Î×¾åÎáé½±ÞìÏ¡Ê¢ÐÓ¾°ÎÝÆÏìÖ¤í¤Ã°ªÔÆÃñðØ
				Dim BlnTEMP1 As Boolean = True
				If ClsDef_Info.CopyCompare = True Then
					'TtÉª»§¤Ì¢ÐîÀÊÓÉ£Ê²Ð¡
					ClsDef_Info.FS_Destination.Flush(True)
					BlnTEMP1 = False
					'TtÎÝÆÏìÖÊÏÑÖÉª»§¤ìî­çïÙÎãÆü×ÛéÞ°ÀÉª»§ äé³ê¤í¤Ã°ªÆâ°¡Í§Ê²Ð¡
					Dim Int64_MaxReadSize As Integer = CType(ClsDef_Info.Lng_ReadSize - 1, Integer)
					Dim ByteMainSt_Temp As Byte() = New Byte(Int64_MaxReadSize) {}
					Dim Int32_Temp As Integer = ClsDef_Info.FS_DestinationRead.Read(ByteMainSt_Temp, 0, ByteMainSt_Temp.Length)
					' A chunk passes only if both the read-back count and every byte match.
					If Int32_Temp = ClsDef_Info.Lng_ReadSize Then
						If memcmp(ByteMainSt_Temp, ClsDef_Info.DataBuff, New UIntPtr(CType(Int32_Temp, UInteger))) = 0 Then
							BlnTEMP1 = True
						End If
					End If
				End If

				Dim BlnStop As Boolean = False
				Try
					'¤ÖÒÜÆùÉª»§ÊÏÑÖº§ÙÅÛ¨æºáÌî­çïÏé×ï×¾¼Û¶×Ì©ÜÐØÉª»§
					If BlnTEMP1 = False Then
						'Tt»ª·¢Ôú¤¦ÉÍäé´êíÈîôÜÐØÉª»§
						IsError = True
						EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
						Exit Try
					End If
					'Tt¥ëÇÛÂÖÉ£Ê²Ð¡¤Í¤³¤ÂêÐÖßÉª»§£Î×¾ÊÊÔÏºÄí×ï×¾
					ClsDef_Info.Offset += ClsDef_Info.Lng_ReadSize
					Try
						' Only the first ProgressBar or Label entry with a control triggers an
						' update, marshalled onto its form's thread. Invoke blocks this callback
						' until SetControl_CopyFile returns. Any UI failure is swallowed so it
						' never stops the copy.
						If ClsDef_Info.Control IsNot Nothing Then
							If ClsDef_Info.Control.Control.Count > 0 Then
								Dim Al_Temp As ArrayList = ClsDef_Info.Control.Control
								For Int_Temp As Integer = 0 To Al_Temp.Count - 1
									Dim ClsDef_Temp As CYRIBEXFile.CYRIBEX_DispControl = CType(Al_Temp(Int_Temp), CYRIBEXFile.CYRIBEX_DispControl)

									Select Case ClsDef_Temp.Int_ControlKind
										Case CYRIBEXFile.CYRIBEX_DispControl_ControlKind.ProgressBar, CYRIBEXFile.CYRIBEX_DispControl_ControlKind.Label
											If ClsDef_Temp.Obj_Control IsNot Nothing Then
												CType(ClsDef_Temp.Obj_Control, Control).Parent.FindForm().Invoke(
													New SetControlCopyFileHandler(AddressOf SetControl_CopyFile), New Object() {ClsDef_Info})
												Exit For
											End If
									End Select
								Next
							End If
						End If
					Catch ex As Exception

					End Try

					'TÊßÞ±ÆüÌÏÚïêÐÊÉª»§Ä½°ì¤ÖÒÜÆùÊÏÑÖÉª»§ëî­çïËÝÙÎã
					'¤³ºÌ°Ï¤Ï¤í¤Ã°ªÎÙÎãÊÑ¨ÛÐïôäé´êíÈîôÜÐØÉª»§
					If Instance_Event_CopyFileDataWrite.Count > 0 Then
						Dim CYRIBEXCopyFile_Temp As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private = GetEvents_Event_CopyFile(
							Instance_Event_CopyFileDataWrite, ClsDef_Info.SourceFile, ClsDef_Info.DestinationFile)
						If CYRIBEXCopyFile_Temp IsNot Nothing Then
							If CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler IsNot Nothing Then
								AddHandler Event_CopyFileDataWrite, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
								Try
									Dim CYRIBEXCopyFileEventArgs_CYRIBEX_Copy As New CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs(
										ClsDef_Info.SourceFileSize, ClsDef_Info.Offset, CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.Running, ClsDef_Info.Obj_Source)
									'EndEventÌÒÇÛÂïêÏºÄí¤í¤Ã°ªÎÏ£ÙýÇÓ¡ÈÊßÞ±ÆüÚÏ¢Ð
									RaiseEvent Event_CopyFileDataWrite(Nothing, CYRIBEXCopyFileEventArgs_CYRIBEX_Copy)
									'EndEventÍÆÄ±Ê§ê½ÛÐïôÊïÃªÐÒÏÍÞæ ÖíÄÓªÑÉª»§ÙÅÛ¨æºáÌÔáá²óÉª»§
									If CYRIBEXCopyFileEventArgs_CYRIBEX_Copy.SearchStop = True Then
										BlnStop = True
										EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop
									End If
									CYRIBEXCopyFileEventArgs_CYRIBEX_Copy = Nothing
								Catch ex As Exception

								End Try
								RemoveHandler Event_CopyFileDataWrite, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
							End If
						End If
					End If
					'TÊÏÑÖÉª»§ÔúÌÞ¿ÍÉª»§¤³ºÌ°Ï¤ÎÀâ²ÒìÖ¤í¤Ã°ªÆâ°¡ÍìÆùÉª»§
					If BlnCls_StopCopyFile = True Then
						BlnStop = True
						EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop
					End If

					' The next read reuses DataBuff. That is possible only because this write has
					' fully completed and been verified.
					If BlnStop = False Then
						'TtÀèÖàÍÌÙÎãîí»ìÐæç­çïÉª»§
						'ÆüÜñ¤ÏÓªÛ×Û××ÏÆÊÉª»§í»ªÀèÖàÍÌÙÎãÉª»§É½£Ê²Ð¡
						With ClsDef_Info
							If .FS_Source Is Nothing Then
								'Û×Û×ÏÆÌÍ
								IsError = True
								EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
							Else
								.FS_Source.BeginRead(.DataBuff, 0, .MaxReadSize,
									New System.AsyncCallback(AddressOf EndReadCallback), ClsDef_Info)
							End If
						End With
					Else
						' Stop requested: EndTypeStyle is already UserStop, so the finish handler
						' reports a user stop rather than an error.
						IsError = True
					End If
				Catch ex As Exception
					'ÆüÜñ¤ÏÓª
					IsError = True
					EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
				End Try
			Catch ex As Exception
				'ÆüÜñ¤ÏÓª
				IsError = True
				EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
			Finally
				If IsError = True Then
					EndReadWriteCallback(ClsDef_Info, EndTypeStyle)
				End If
			End Try
		End Sub

		'Í³×òïôî­çïÀèÖà¥Í§ÀÐ ÎÝÆÏìÖÉª»§Ì©³§ÜÙÎãî­çïËÝÙÎã £Î×¾Ê²Ð¡ëî­çïÆâ°¡ÛéÖÓ¡Úªê³ì±Ê¢ÐÙÎãÙÅÛ¨æºá
		Private Sub EndWritesCallback(ByVal Ar As System.IAsyncResult)
			' Mirrors EndWriteCallback for destination 0 of the multi-destination chain; the other
			' destinations were already verified in EndReadsCallback.
			Dim IsError As Boolean = False
			Dim ClsDef_Info As CYRIBEX_CopyFileInfo = Nothing
			'Io­Ïºý°¡Ó«Ö§ëî­çïÙÛéÖÓ¡ÜªÛÐÊÉ³ÄÅÞ°ÀÊÉª»§
			Dim EndTypeStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
			Try
				ClsDef_Info = CType(Ar.AsyncState, CYRIBEX_CopyFileInfo)
				'TtÎ×Ê§Ê²Ì©ÜÐØî­çïËÝÙÎãÉª»§Ì©³§ÜÙÎãÉª»§¿ÝÚç³·°Ï²Ô¹¿Í Ê¢ÐÆâÎ×
				ClsDef_Info.FS_Destinations(0).EndWrite(Ar)
				'Tt£Ò£Ö²»§ßÉÝ­Î»§»ÑÒÇØÃÙÎãê³ì±Ê¢ÐÓ¾°ÎÝÆÏìÖÙÎã¤ÖÒÜÆùÔÆÃñðØ
				Dim BlnTEMP1 As Boolean = True
				' Verifies destination 0 through FS_DestinationReads(0) in the same way, with a
				' buffer of exactly Lng_ReadSize bytes.
				If ClsDef_Info.CopyCompare = True Then
					'TtÉª»§¤Ì¢ÐîÀÊÓÉ£Ê²Ð¡
					ClsDef_Info.FS_Destinations(0).Flush(True)
					BlnTEMP1 = False
					'TtÎÝÆÏìÖÊÏÑÖÉª»§¤ìî­çïÙÎãÆü×ÛéÞ°ÀÉª»§ äé³ê¤í¤Ã°ªÆâ°¡Í§Ê²Ð¡
					Dim Int64_MaxReadSize As Integer = CType(ClsDef_Info.Lng_ReadSize, Integer) - 1
					Dim ByteMainSt_Temp As Byte() = New Byte(Int64_MaxReadSize) {}
					Dim Int32_Temp As Integer = ClsDef_Info.FS_DestinationReads(0).Read(ByteMainSt_Temp, 0, ByteMainSt_Temp.Length)
					If Int32_Temp = ClsDef_Info.Lng_ReadSize Then
						If memcmp(ByteMainSt_Temp, ClsDef_Info.DataBuff, New UIntPtr(CType(Int32_Temp, UInteger))) = 0 Then
							BlnTEMP1 = True
						End If
					End If
				End If

				Dim BlnStop As Boolean = False
				Try
					'¤ÖÒÜÆùÉª»§ÊÏÑÖº§ÙÅÛ¨æºáÌî­çïÏé×ï×¾¼Û¶×Ì©ÜÐØÉª»§
					If BlnTEMP1 = False Then
						'Tt»ª·¢Ôú¤¦ÉÍäé´êíÈîôÜÐØÉª»§
						IsError = True
						EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
						Exit Try
					End If
					'Tt¥ëÇÛÂÖÉ£Ê²Ð¡¤Í¤³¤ÂêÐÖßÉª»§£Î×¾ÊÊÔÏºÄí×ï×¾
					ClsDef_Info.Offset += ClsDef_Info.Lng_ReadSize
					Try
						If ClsDef_Info.Control IsNot Nothing Then
							If ClsDef_Info.Control.Control.Count > 0 Then
								Dim Al_Temp As ArrayList = ClsDef_Info.Control.Control
								Dim Int_Temp As Integer = 0
								For Int_Temp = 0 To Al_Temp.Count - 1
									Dim ClsDef_Temp As CYRIBEXFile.CYRIBEX_DispControl = CType(Al_Temp(Int_Temp), CYRIBEXFile.CYRIBEX_DispControl)

									Select Case ClsDef_Temp.Int_ControlKind
										Case CYRIBEXFile.CYRIBEX_DispControl_ControlKind.ProgressBar, CYRIBEXFile.CYRIBEX_DispControl_ControlKind.Label
											If ClsDef_Temp.Obj_Control IsNot Nothing Then
												' Unlike the single-destination path, FindForm is
												' checked for Nothing before Invoke, so a control
												' not yet on a form is skipped silently.
												If CType(ClsDef_Temp.Obj_Control, Control).Parent.FindForm() IsNot Nothing Then
													CType(ClsDef_Temp.Obj_Control, Control).Parent.FindForm().Invoke(
														New SetControlCopyFileHandler(AddressOf SetControl_CopyFile), New Object() {ClsDef_Info})
													Exit For
												End If
											End If
									End Select
								Next
							End If
						End If
					Catch ex As Exception

					End Try


					'TÊßÞ±ÆüÌÏÚïêÐÊÉª»§Ä½°ì¤ÖÒÜÆùÊÏÑÖÉª»§ëî­çïËÝÙÎã
					'¤³ºÌ°Ï¤Ï¤í¤Ã°ªÎÙÎãÊÑ¨ÛÐïôäé´êíÈîôÜÐØÉª»§
					If Instance_Event_CopyFileDataWrite.Count > 0 Then
						Dim CYRIBEXCopyFile_Temp As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private = GetEvents_Event_CopyFile(
							Instance_Event_CopyFileDataWrite, ClsDef_Info.SourceFile, ClsDef_Info.DestinationFile)
						If CYRIBEXCopyFile_Temp IsNot Nothing Then
							If CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler IsNot Nothing Then
								AddHandler Event_CopyFileDataWrite, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
								Try
									Dim CYRIBEXCopyFileEventArgs_CYRIBEX_Copy As New CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs(
									ClsDef_Info.SourceFileSize, ClsDef_Info.Offset, CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.Running, ClsDef_Info.Obj_Source)
									'EndEventÌÒÇÛÂïêÏºÄí¤í¤Ã°ªÎÏ£ÙýÇÓ¡ÈÊßÞ±ÆüÚÏ¢Ð
									RaiseEvent Event_CopyFileDataWrite(Nothing, CYRIBEXCopyFileEventArgs_CYRIBEX_Copy)

									'EndEventÍÆÄ±Ê§ê½ÛÐïôÊïÃªÐÒÏÍÞæ ÖíÄÓªÑÉª»§ÙÅÛ¨æºáÌÔáá²óÉª»§
									If CYRIBEXCopyFileEventArgs_CYRIBEX_Copy.SearchStop = True Then
										BlnStop = True
										EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop
									End If
									CYRIBEXCopyFileEventArgs_CYRIBEX_Copy = Nothing
								Catch ex As Exception

								End Try
								RemoveHandler Event_CopyFileDataWrite, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
							End If
						End If
					End If
					'TÊÏÑÖÉª»§ÔúÌÞ¿ÍÉª»§¤³ºÌ°Ï¤ÎÀâ²ÒìÖ¤í¤Ã°ªÆâ°¡ÍìÆùÉª»§
					If BlnCls_StopCopyFile = True Then
						BlnStop = True
						EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop
					End If

					If BlnStop = False Then
						'TtÀèÖàÍÌÙÎãîí»ìÐæç­çïÉª»§
						'ÆüÜñ¤ÏÓªÛ×Û××ÏÆÊÉª»§í»ªÀèÖàÍÌÙÎãÉª»§É½£Ê²Ð¡
						With ClsDef_Info
							If .FS_Source Is Nothing Then
								'Û×Û×ÏÆÌÍ
								IsError = True
								EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
							Else
								' Loops back to EndReadsCallback so the next chunk again goes to
								' every destination.
								.FS_Source.BeginRead(.DataBuff, 0, .MaxReadSize,
									New System.AsyncCallback(AddressOf EndReadsCallback), ClsDef_Info)
							End If
						End With
					Else
						IsError = True
					End If
				Catch ex As Exception
					'ÆüÜñ¤ÏÓª
					IsError = True
					EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
				End Try
			Catch ex As Exception
				'ÆüÜñ¤ÏÓª
				IsError = True
				EndTypeStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
			Finally
				If IsError = True Then
					EndReadWriteCallback(ClsDef_Info, EndTypeStyle)
				End If
			End Try
		End Sub

		'Í³×òïôî­çïÀèÖà¥Í§ÀÐÊïÃªÐÒÏº³ÄÅÞ°ÀÊÉª»§Ä½°ìÏë²Òì£Í·°Ï²ÔÃ°Ô£
		Private Sub EndReadWriteCallback(ByRef ClsRef_FileCopyInfo As CYRIBEX_CopyFileInfo,
			ByVal IntVal_EndStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle)
			' These -1 values reach the end event when the record is Nothing or cleanup throws
			' before the size and offset are captured.
			Dim Lng_End_SourceSize As Long = -1
			Dim Lng_End_Offset As Long = -1
			Try
				If ClsRef_FileCopyInfo IsNot Nothing Then
					'TtÎ×Ê§Ê²Ì©ÜÐØî­çïÎ×Ê§Ê²Ì©ÜÐØË³ÆÙÔÆéÉª»§Ïë²ÒìÆüÊÞÛÐÐ¡
					With ClsRef_FileCopyInfo									     'ÊßÞ±Æü·ïÛÐÊÉª»§»ÏâÐ
						' Each stream is closed, disposed and set to Nothing, so a second call on
						' the same record skips it.
						If .FS_Source IsNot Nothing Then
							With .FS_Source
								.Close()									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
								.Dispose()											     'Î×Ê§Ê²Ì©ÜÐØ¾¯ÆÈ
							End With
							.FS_Source = Nothing									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
						End If
						If .FS_Destination IsNot Nothing Then
							With .FS_Destination
								.Close()									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
								.Dispose()											     'Î×Ê§Ê²Ì©ÜÐØ¾¯ÆÈ
							End With
							.FS_Destination = Nothing									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
						End If
						If .FS_DestinationRead IsNot Nothing Then
							With .FS_DestinationRead
								.Close()									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
								.Dispose()											     'Î×Ê§Ê²Ì©ÜÐØ¾¯ÆÈ
							End With
							.FS_DestinationRead = Nothing									     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
						End If
						' The arrays are released in their own Try blocks so a failure there does
						' not skip the metadata copy and the end event.
						Try
							If .FS_Destinations IsNot Nothing Then
								For NewLoop As Integer = 0 To (.FS_Destinations.Length - 1)
									If .FS_Destinations(NewLoop) IsNot Nothing Then
									'Î×Ê§Ê²Ì©ÜÐØÎòÊÊ»Ïâ ¤¤¤³Ê± ¤ÖÒÜÆùÃ×Ô£îÀÊÓÉ£Ê²Ð¡
									.FS_Destinations(NewLoop).Close()											     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
									.FS_Destinations(NewLoop).Dispose()											     'Î×Ê§Ê²Ì©ÜÐØ¾¯ÆÈ
									End If
									.FS_Destinations(NewLoop) = Nothing
								Next
								'Î×Ê§Ê²Ì©ÜÐØÎòÊÊ»Ïâ ¤¤¤³Ê±
								.FS_Destinations = Nothing
							End If
						Catch ex As Exception

						End Try
						Try
							If .FS_DestinationReads IsNot Nothing Then
								If .FS_DestinationReads.Length > 0 Then
									For NewLoop As Integer = 0 To (.FS_DestinationReads.Length - 1)
										If .FS_DestinationReads(NewLoop) IsNot Nothing Then
											'Î×Ê§Ê²Ì©ÜÐØÂãÊÊ»Ïâ
											With .FS_DestinationReads(NewLoop)
												.Close()											     'Î×Ê§Ê²Ì©ÜÐØ»Ïâ¤
												.Dispose()											     'Î×Ê§Ê²Ì©ÜÐØ¾¯ÆÈ
											End With
										End If
										.FS_DestinationReads(NewLoop) = Nothing
									Next
									.FS_DestinationReads = Nothing
								End If
							End If
						Catch ex As Exception

						End Try
					End With
					'TtÊÏÑÖÉª»§âÏÆÈÔúÚçï£Î×¾ÊÊÔÏº
					Dim CurrentDirectoryPath As String = System.IO.Directory.GetCurrentDirectory()
					Dim SourceInfo As New System.IO.FileInfo(ClsRef_FileCopyInfo.SourceFile)
					'TtÊßÞ±Æü½°ìÊÞÛÐã ÊßÞ±ÆüÔí×öÌÉª»§ÎÁ±Ä²ÝÍÉª»§
					If ClsRef_FileCopyInfo.DestinationFiles Is Nothing Then

						Dim DestinationInfo As New System.IO.FileInfo(ClsRef_FileCopyInfo.DestinationFile)
						' Metadata is copied only when the lengths are equal, so a copy stopped
						' after 2 of 5 chunks keeps its own times and attributes. Each property
						' has its own Try, so one failure does not block the rest.
						If SourceInfo.Length = DestinationInfo.Length Then
							'TÊßÞ±ÆüÆüÊÞÛÐãÝü×Ã²ÝÍÉª»§
							Try
								DestinationInfo.CreationTimeUtc = SourceInfo.CreationTimeUtc
							Catch ex As Exception

							End Try
							Try
								DestinationInfo.LastWriteTimeUtc = SourceInfo.LastWriteTimeUtc
							Catch ex As Exception
							End Try
							Try
								DestinationInfo.SetAccessControl(SourceInfo.GetAccessControl())
							Catch ex As Exception

							End Try
							Try
								DestinationInfo.Attributes = SourceInfo.Attributes
							Catch ex As Exception
							End Try
						End If

					Else
						' An exception marks that destination NOTCOPY. The Finally then sets any
						' status that is not NOTCOPY to NOERROR, even when the lengths differed
						' and nothing was copied.
						For MorLoop As Integer = 0 To (ClsRef_FileCopyInfo.DestinationFiles.Length - 1)
							Try
								Dim DestinationInfo As New System.IO.FileInfo(ClsRef_FileCopyInfo.DestinationFiles(MorLoop))
								If SourceInfo.Length = DestinationInfo.Length Then
									'TÊßÞ±ÆüÆüÊÞÛÐãÝü×Ã²ÝÍÉª»§
									Try
										DestinationInfo.CreationTimeUtc = SourceInfo.CreationTimeUtc
									Catch ex As Exception

									End Try
									Try
										DestinationInfo.LastWriteTimeUtc = SourceInfo.LastWriteTimeUtc
									Catch ex As Exception
									End Try
									Try
										DestinationInfo.SetAccessControl(SourceInfo.GetAccessControl())
									Catch ex As Exception
									End Try
									Try
										DestinationInfo.Attributes = SourceInfo.Attributes
									Catch ex As Exception

									End Try
								End If
							Catch ex As Exception
								ClsRef_FileCopyInfo.CopyErrorStyle(MorLoop) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY
							Finally
								If ClsRef_FileCopyInfo.CopyErrorStyle(MorLoop) <>
									CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOTCOPY Then
									ClsRef_FileCopyInfo.CopyErrorStyle(MorLoop) = CYRIBEXFile.CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_NOERROR
								End If
							End Try

						Next

					End If
					'TtÃñðØÊïÃªÐÒÏºÄÅÞ°ÀÊÉª»§
					Lng_End_SourceSize = ClsRef_FileCopyInfo.SourceFileSize
					Lng_End_Offset = ClsRef_FileCopyInfo.Offset
				End If
			Catch ex As Exception

			Finally
				' Runs in Finally so the end event and the reset of IntCls_CopyFileRun to 0 happen
				' even if cleanup threw.
				Try
					Dim Obj_Source As Object = Nothing
					If ClsRef_FileCopyInfo IsNot Nothing Then
						Obj_Source = ClsRef_FileCopyInfo.Obj_Source
						' The pair's handler is attached for one raise, with the full record added
						' as CopyInfo. Afterwards the registration is removed from
						' Instance_Event_CopyFileEnd, even when its handler is Nothing, so each
						' pair receives at most one end event.
						If Instance_Event_CopyFileEnd.Count > 0 Then
							'Tt¤ÖÒÜÆùÊ²¬ðãÒÅ¹ÉÍäé´ìÐ
							Dim CYRIBEXCopyFile_Temp As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private = GetEvents_Event_CopyFile(
								Instance_Event_CopyFileEnd, ClsRef_FileCopyInfo.SourceFile, ClsRef_FileCopyInfo.DestinationFile)
							If CYRIBEXCopyFile_Temp IsNot Nothing Then
								'TtèºÇØìÐäõíÔÆæ¬ðÆâ°¡£ÒÏÐ
								If CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler IsNot Nothing Then
									AddHandler Event_CopyFileEnd, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
									'TtÙÎãÑÌ±¬ðãÒÅ¹¡ýÙÎãÊ²³ÜãÙÎãÑÌ±¶ñð½
									Dim CYRIBEXCopyFileEventArgs_CYRIBEX_Copy As New CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs(Lng_End_SourceSize, Lng_End_Offset,
										IntVal_EndStyle, Obj_Source)
									CYRIBEXCopyFileEventArgs_CYRIBEX_Copy.CopyInfo = ClsRef_FileCopyInfo
									'TtÊßÞ±ÆüêÏºÄÏ²Ôº§ÙÅÖçï¬ðãÒÅ¹¡ýÙÎã
									Try
										' Handler exceptions are swallowed so the running flag
										' below is always reset.
										RaiseEvent Event_CopyFileEnd(Nothing, CYRIBEXCopyFileEventArgs_CYRIBEX_Copy)
									Catch ex As Exception

									End Try
									CYRIBEXCopyFileEventArgs_CYRIBEX_Copy = Nothing
									RemoveHandler Event_CopyFileEnd, CYRIBEXCopyFile_Temp.IntCls_Instance_Event_Handler
								End If
								'TtÖ§ëî­çýÙÎãÑÌ±»§ßÊÉª»§é½îÀ½ÇÙù
								Instance_Event_CopyFileEnd.Remove(CYRIBEXCopyFile_Temp)
							End If
						End If
					End If

					'Tt³ÄÅÞ°ÀÉª»§âÖÍòí»Äáé½
					IntCls_CopyFileRun = 0
				Catch ex As Exception

				End Try

			End Try
		End Sub

		'¤ÖÒÜÆùÊ²¬ðãÒÅ¹ÉÍäé´ìÐÙÎãÑÌ±ëî­çï½ïÔ´²÷ÙÎãÎòÆ¤
		Private Function GetEvents_Event_CopyFile(ByVal List As ArrayList,
			ByVal StrVal_SourcePath As String, ByVal StrVal_Destination As String) As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private
			' Returns the first registration whose source and destination strings both equal the
			' arguments under VB string equality. It returns Nothing when the list is Nothing or
			' nothing matches. For Each casts every element, so a non-matching element type
			' throws, is swallowed, and also yields Nothing.
			Dim RetCYRIBEXCopyFileEvents As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private = Nothing
			Try
				If List IsNot Nothing Then
					For Each Obj As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXCopyFileEvents_Private In List
						If Obj.Str_SourceName = StrVal_SourcePath AndAlso Obj.Str_Destinaton = StrVal_Destination Then
							RetCYRIBEXCopyFileEvents = Obj
							Exit For
						End If
					Next
				End If
			Catch ex As Exception

			End Try
			Return RetCYRIBEXCopyFileEvents
		End Function


	End Class
End Class
