' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): the file format of
' FpSpread.Save / Open / OpenSpreadFile. It is a plain XML file of the stand-in's own:
'   <SpreadFile>
'     <Sheet Name="Sheet1" RowCount="55" ColumnCount="4" RowHeaderVisible="true" ColumnHeaderVisible="true">
'       <Column Index="0" Label="C" Width="28"><CellType Kind="CheckBoxCellType" /></Column>
'       <Cell Row="0" Column="1"><Value Type="String">text</Value><CellType Kind="TextCellType" /></Cell>
'     </Sheet>
'   </SpreadFile>
' Value types: String, Boolean, Byte, Int16, Int32, Int64, Single, Double, Decimal (invariant
' text), Image (PNG in base64); any other value is kept as its text. An EmptyCellType keeps its
' background image in a BackgroundImage child (PNG in base64).

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    Friend Module SpreadFile

        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ' Writes the sheets; when dataOnly, cell types and column widths are left out.
        Friend Sub Write(sheets As IEnumerable(Of SheetView), fileName As String, dataOnly As Boolean)
            Dim doc As New XmlDocument
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            Dim root = doc.CreateElement("SpreadFile")
            doc.AppendChild(root)

            For Each sheet In sheets
                Dim sx = doc.CreateElement("Sheet")
                root.AppendChild(sx)
                sx.SetAttribute("Name", sheet.SheetName)
                sx.SetAttribute("RowCount", sheet.RowCount.ToString(Inv))
                sx.SetAttribute("ColumnCount", sheet.ColumnCount.ToString(Inv))
                sx.SetAttribute("RowHeaderVisible", XmlConvert.ToString(sheet.RowHeader.Visible))
                sx.SetAttribute("ColumnHeaderVisible", XmlConvert.ToString(sheet.ColumnHeader.Visible))

                For c = 0 To sheet.ColumnCount - 1
                    Dim col = sheet.Columns.Get(c)
                    Dim cx = doc.CreateElement("Column")
                    cx.SetAttribute("Index", c.ToString(Inv))
                    cx.SetAttribute("Label", col.Label)
                    If Not dataOnly Then
                        cx.SetAttribute("Width", col.Width.ToString("R", Inv))
                        If col.CellType IsNot Nothing Then cx.AppendChild(CellTypeElement(doc, col.CellType))
                    End If
                    sx.AppendChild(cx)
                Next

                For r = 0 To sheet.RowCount - 1
                    For c = 0 To sheet.ColumnCount - 1
                        Dim cell = sheet.PeekCell(r, c)
                        If cell Is Nothing Then Continue For
                        Dim hasType = Not dataOnly AndAlso cell.CellType IsNot Nothing
                        If cell.Value Is Nothing AndAlso Not hasType Then Continue For
                        Dim cx = doc.CreateElement("Cell")
                        cx.SetAttribute("Row", r.ToString(Inv))
                        cx.SetAttribute("Column", c.ToString(Inv))
                        If cell.Value IsNot Nothing Then cx.AppendChild(ValueElement(doc, cell.Value))
                        If hasType Then cx.AppendChild(CellTypeElement(doc, cell.CellType))
                        sx.AppendChild(cx)
                    Next
                Next
            Next

            doc.Save(fileName)
        End Sub

        ' Reads the sheets of a file written by Write; throws when the file is not one.
        Friend Function Read(fileName As String) As List(Of SheetView)
            Dim doc As New XmlDocument
            doc.Load(fileName)
            Dim root = doc.DocumentElement
            If root Is Nothing OrElse root.Name <> "SpreadFile" Then
                Throw New InvalidDataException(fileName & " is not a spread file.")
            End If

            Dim sheets As New List(Of SheetView)
            For Each sx As XmlElement In root.SelectNodes("Sheet")
                Dim sheet As New SheetView
                sheet.SheetName = sx.GetAttribute("Name")
                sheet.ColumnCount = Integer.Parse(sx.GetAttribute("ColumnCount"), Inv)
                sheet.RowCount = Integer.Parse(sx.GetAttribute("RowCount"), Inv)
                sheet.RowHeader.Visible = XmlConvert.ToBoolean(sx.GetAttribute("RowHeaderVisible"))
                sheet.ColumnHeader.Visible = XmlConvert.ToBoolean(sx.GetAttribute("ColumnHeaderVisible"))

                For Each cx As XmlElement In sx.SelectNodes("Column")
                    Dim col = sheet.Columns.Get(Integer.Parse(cx.GetAttribute("Index"), Inv))
                    col.Label = cx.GetAttribute("Label")
                    If cx.HasAttribute("Width") Then col.Width = Single.Parse(cx.GetAttribute("Width"), Inv)
                    Dim tx = cx("CellType")
                    If tx IsNot Nothing Then col.CellType = ReadCellType(tx)
                Next

                For Each cx As XmlElement In sx.SelectNodes("Cell")
                    Dim cell = sheet.Cells(Integer.Parse(cx.GetAttribute("Row"), Inv), Integer.Parse(cx.GetAttribute("Column"), Inv))
                    Dim vx = cx("Value")
                    If vx IsNot Nothing Then cell.Value = ReadValue(vx)
                    Dim tx = cx("CellType")
                    If tx IsNot Nothing Then cell.CellType = ReadCellType(tx)
                Next

                sheets.Add(sheet)
            Next
            Return sheets
        End Function

        Private Function ValueElement(doc As XmlDocument, value As Object) As XmlElement
            Dim vx = doc.CreateElement("Value")
            If TypeOf value Is Image Then
                vx.SetAttribute("Type", "Image")
                vx.InnerText = ImageToText(DirectCast(value, Image))
                Return vx
            End If
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Boolean, TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    vx.SetAttribute("Type", value.GetType().Name)
                    If TypeOf value Is Single Then
                        vx.InnerText = DirectCast(value, Single).ToString("R", Inv)
                    ElseIf TypeOf value Is Double Then
                        vx.InnerText = DirectCast(value, Double).ToString("R", Inv)
                    Else
                        vx.InnerText = Convert.ToString(value, Inv)
                    End If
                Case Else
                    vx.SetAttribute("Type", "String")
                    vx.InnerText = Convert.ToString(value)
            End Select
            Return vx
        End Function

        Private Function ReadValue(vx As XmlElement) As Object
            Dim text = vx.InnerText
            Select Case vx.GetAttribute("Type")
                Case "String" : Return text
                Case "Boolean" : Return Boolean.Parse(text)
                Case "Byte" : Return Byte.Parse(text, Inv)
                Case "Int16" : Return Short.Parse(text, Inv)
                Case "Int32" : Return Integer.Parse(text, Inv)
                Case "Int64" : Return Long.Parse(text, Inv)
                Case "Single" : Return Single.Parse(text, Inv)
                Case "Double" : Return Double.Parse(text, Inv)
                Case "Decimal" : Return Decimal.Parse(text, Inv)
                Case "Image" : Return TextToImage(text)
            End Select
            Throw New InvalidDataException("Unknown value type " & vx.GetAttribute("Type") & ".")
        End Function

        Private Function CellTypeElement(doc As XmlDocument, cellType As BaseCellType) As XmlElement
            Dim tx = doc.CreateElement("CellType")
            tx.SetAttribute("Kind", cellType.ToString())
            Dim empty = TryCast(cellType, EmptyCellType)
            If empty IsNot Nothing AndAlso empty.BackgroundImage IsNot Nothing AndAlso empty.BackgroundImage.Image IsNot Nothing Then
                Dim ix = doc.CreateElement("BackgroundImage")
                ix.InnerText = ImageToText(empty.BackgroundImage.Image)
                tx.AppendChild(ix)
            End If
            Return tx
        End Function

        Private Function ReadCellType(tx As XmlElement) As BaseCellType
            ' Only these four kinds are read back, and any other kind makes Read throw. Spread
            ' itself supports many more cell types.
            Select Case tx.GetAttribute("Kind")
                Case "CheckBoxCellType" : Return New CheckBoxCellType
                Case "TextCellType" : Return New TextCellType
                Case "ImageCellType" : Return New ImageCellType
                Case "EmptyCellType"
                    Dim empty As New EmptyCellType
                    Dim ix = tx("BackgroundImage")
                    If ix IsNot Nothing Then empty.BackgroundImage = New FarPoint.Win.Picture With {.Image = TextToImage(ix.InnerText)}
                    Return empty
            End Select
            Throw New InvalidDataException("Unknown cell type " & tx.GetAttribute("Kind") & ".")
        End Function

        Private Function ImageToText(image As Image) As String
            Using ms As New MemoryStream
                image.Save(ms, ImageFormat.Png)
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Function

        ' A Bitmap that no longer needs the stream it was read from.
        Private Function TextToImage(text As String) As Image
            Using ms As New MemoryStream(Convert.FromBase64String(text)), read = Image.FromStream(ms)
                Return New Bitmap(read)
            End Using
        End Function

    End Module

End Namespace
