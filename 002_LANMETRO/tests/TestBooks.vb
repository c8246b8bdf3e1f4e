Imports System.Reflection
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet
Imports A = DocumentFormat.OpenXml.Drawing
Imports S = DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' テスト用の Excel ブック（.xlsx）と PNG 画像を作る。フォームを調べる補助も置く。
''' </summary>
Friend Module TestBooks

    ''' <summary>図形の種類：0=円、1=四角、2=三角</summary>
    Friend Function MakePicture(ByVal IntShape As Integer, ByVal IntWidth As Integer, ByVal IntHeight As Integer) As Byte()
        ' Draws one black shape on a white canvas of the given size and returns the whole image as
        ' PNG bytes. 0 gives a circle and 1 a square. Any other value, negative ones included,
        ' gives the triangle.
        Using BmpLoc As New Bitmap(IntWidth, IntHeight)
            Using GrLoc As Graphics = Graphics.FromImage(BmpLoc)
                GrLoc.Clear(Color.White)
                ' Integer division puts the shape in the middle three-fifths of the canvas. For
                ' 100 x 50 the rectangle starts at (20, 10) and is 60 x 30.
                Dim RectLoc As New Rectangle(IntWidth \ 5, IntHeight \ 5, IntWidth * 3 \ 5, IntHeight * 3 \ 5)
                Select Case IntShape
                    Case 0
                        GrLoc.FillEllipse(Brushes.Black, RectLoc)
                    Case 1
                        GrLoc.FillRectangle(Brushes.Black, RectLoc)
                    Case Else
                        ' The triangle's base runs along the bottom edge of the rectangle, and its
                        ' apex sits at the middle of the top edge. With the 100 x 50 rectangle the
                        ' points are (20,40), (80,40) and (50,10).
                        GrLoc.FillPolygon(Brushes.Black, {New Point(RectLoc.Left, RectLoc.Bottom), New Point(RectLoc.Right, RectLoc.Bottom), New Point(RectLoc.Left + RectLoc.Width \ 2, RectLoc.Top)})
                End Select
            End Using
            ' The save runs after the Graphics block has ended, so every shape is already drawn on
            ' the bitmap when it is encoded.
            Using MsLoc As New MemoryStream
                BmpLoc.Save(MsLoc, ImageFormat.Png)
                Return MsLoc.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' シートごとに PNG 画像を貼ったブックを作る。StrSheets(i) のシートに BytPictures(i) の画像を並べる。
    ''' 画像がないシートは空のままにする。
    ''' </summary>
    Friend Sub MakeBook(ByVal StrPath As String, ByVal StrSheets() As String, ByVal BytPictures As Byte()()())
        ' Creates the target folder and any missing parents. If the folder already exists, nothing
        ' changes.
        Directory.CreateDirectory(Path.GetDirectoryName(StrPath))
        Using DocLoc As SpreadsheetDocument = SpreadsheetDocument.Create(StrPath, SpreadsheetDocumentType.Workbook)
            Dim WbPart As WorkbookPart = DocLoc.AddWorkbookPart()
            WbPart.Workbook = New S.Workbook()
            Dim SheetsLoc As S.Sheets = WbPart.Workbook.AppendChild(New S.Sheets())
            ' One counter serves every sheet, so each picture in the workbook gets its own drawing
            ' id, starting at 1.
            Dim UIntPicId As UInteger = 1
            ' BytPictures is indexed in step with StrSheets, so it must have at least as many
            ' entries. A Nothing or empty entry leaves that sheet without a drawing part.
            For IntSheet As Integer = 0 To StrSheets.Length - 1
                Dim WsPart As WorksheetPart = WbPart.AddNewPart(Of WorksheetPart)()
                ' The Drawing element is appended after SheetData, which keeps the schema order of
                ' worksheet children.
                WsPart.Worksheet = New S.Worksheet(New S.SheetData())
                Dim BytSheetPictures As Byte()() = BytPictures(IntSheet)
                If BytSheetPictures IsNot Nothing AndAlso BytSheetPictures.Length > 0 Then
                    Dim DrPart As DrawingsPart = WsPart.AddNewPart(Of DrawingsPart)()
                    ' The worksheet finds its drawing part through this relationship id.
                    WsPart.Worksheet.Append(New S.Drawing() With {.Id = WsPart.GetIdOfPart(DrPart)})
                    DrPart.WorksheetDrawing = New Xdr.WorksheetDrawing()
                    For IntPic As Integer = 0 To BytSheetPictures.Length - 1
                        Dim ImgPart As ImagePart = DrPart.AddImagePart(ImagePartType.Png)
                        Using MsLoc As New MemoryStream(BytSheetPictures(IntPic))
                            ImgPart.FeedData(MsLoc)
                        End Using
                        ' Each picture is anchored from row IntRow to row IntRow + 10 and from
                        ' column 1 to column 5. The next picture starts 12 rows lower, so picture
                        ' 0 takes rows 0–10 and picture 1 takes rows 12–22.
                        Dim IntRow As Integer = IntPic * 12
                        ' Blip.Embed links the picture to its image part through the relationship
                        ' id. The name counts pictures within the sheet, while Id counts across
                        ' the whole workbook.
                        DrPart.WorksheetDrawing.Append(New Xdr.TwoCellAnchor(
                            New Xdr.FromMarker(New Xdr.ColumnId("1"), New Xdr.ColumnOffset("0"), New Xdr.RowId(IntRow.ToString()), New Xdr.RowOffset("0")),
                            New Xdr.ToMarker(New Xdr.ColumnId("5"), New Xdr.ColumnOffset("0"), New Xdr.RowId((IntRow + 10).ToString()), New Xdr.RowOffset("0")),
                            New Xdr.Picture(
                                New Xdr.NonVisualPictureProperties(
                                    New Xdr.NonVisualDrawingProperties() With {.Id = UIntPicId, .Name = "Picture " & (IntPic + 1).ToString()},
                                    New Xdr.NonVisualPictureDrawingProperties()),
                                New Xdr.BlipFill(
                                    New A.Blip() With {.Embed = DrPart.GetIdOfPart(ImgPart)},
                                    New A.Stretch(New A.FillRectangle())),
                                New Xdr.ShapeProperties(
                                    New A.Transform2D(New A.Offset() With {.X = 0, .Y = 0}, New A.Extents() With {.Cx = 1905000, .Cy = 1905000}),
                                    New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle})),
                            New Xdr.ClientData()))
                        UIntPicId += 1UI
                    Next
                End If
                ' The sheet points to its worksheet part by relationship id. SheetId is 1-based
                ' and follows the order of StrSheets.
                SheetsLoc.Append(New S.Sheet() With {.Id = WbPart.GetIdOfPart(WsPart), .SheetId = CUInt(IntSheet + 1), .Name = StrSheets(IntSheet)})
            Next
            ' The workbook is saved explicitly before the Using block disposes the document and
            ' closes the package file.
            WbPart.Workbook.Save()
        End Using
    End Sub

    ''' <summary>フォームの文字列（キャプションと内部の文字列フィールド）</summary>
    Friend Function GetFormStrings(ByVal FrmVal As Form) As String
        ' The result is the caption, followed by each string field on its own line after a LF. A
        ' field holding Nothing adds an empty line.
        Dim StrAll As String = FrmVal.Text
        Dim TypeOne As Type = FrmVal.GetType()
        ' The walk goes from the runtime type up to, but not including, Form, so only fields
        ' declared in the derived form classes are read. DeclaredOnly stops an inherited public
        ' field from being read once per level.
        Do While TypeOne IsNot Nothing AndAlso TypeOne IsNot GetType(Form)
            For Each FieldOne As FieldInfo In TypeOne.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
                ' Only fields whose declared type is exactly String are taken. Object fields that
                ' happen to hold text are skipped.
                If FieldOne.FieldType Is GetType(String) Then
                    StrAll &= vbLf & CStr(FieldOne.GetValue(FrmVal))
                End If
            Next
            TypeOne = TypeOne.BaseType
        Loop
        Return StrAll
    End Function

    ''' <summary>Private のメソッドを呼ぶ</summary>
    Friend Function CallPrivate(ByVal ObjVal As Object, ByVal StrName As String, ParamArray ObjArgs() As Object) As Object
        ' Only non-public instance methods visible on the runtime type are searched. If the name
        ' is not found, GetMethod returns Nothing and the Invoke call fails. If the name is
        ' overloaded, GetMethod throws. An exception raised inside the method arrives wrapped in
        ' TargetInvocationException.
        Return ObjVal.GetType().GetMethod(StrName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ObjVal, ObjArgs)
    End Function

End Module
