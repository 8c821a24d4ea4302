' Stand-in for GemBox.Spreadsheet (the commercial spreadsheet component, old API with SaveXls/LoadXls),
' which no package registry here serves. It holds only the members the program calls and hands the
' work to NPOI HSSF (.xls); SaveOds writes the values alone as an OpenDocument spreadsheet itself.
' Units as the callers use them: font size and row height in twips (1/20 point), column width in
' 1/256 of a character, font weight 700 bold / 400 normal.
' Styles set on a cell, its row or its column are kept per property; the one set last wins.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace GemBox.Spreadsheet

    <Flags()> Public Enum MultipleBorders
        Top = 1
        Bottom = 2
        Left = 4
        Right = 8
        Outside = 15
    End Enum
    Public Enum LineStyle
        Thin = 1
    End Enum
    Public Enum HorizontalAlignmentStyle
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum
    Public Enum VerticalAlignmentStyle
        Center = 1
    End Enum
    Public Enum FillPatternStyle
        Solid = 1
    End Enum

    Public Class ExcelFile
        Public ReadOnly Property Worksheets As New ExcelWorksheetCollection

        Public Sub SaveXls(ByVal fileName As String)
            Dim wb As New HSSFWorkbook
            Dim w As New XlsWriter(wb)
            For Each ws As ExcelWorksheet In Worksheets.List
                w.WriteSheet(ws, wb.CreateSheet(ws.Name))
            Next
            Dim active As Integer = Math.Max(0, Worksheets.List.IndexOf(Worksheets.ActiveWorksheet))
            If Worksheets.List.Count > 0 Then
                wb.SetActiveSheet(active)
                For i As Integer = 0 To Worksheets.List.Count - 1
                    wb.GetSheetAt(i).IsSelected = (i = active)
                Next
            End If
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                wb.Write(fs)
            End Using
        End Sub

        ''' <summary>An OpenDocument spreadsheet holding each sheet's values, without styles.</summary>
        Public Sub SaveOds(ByVal fileName As String)
            ' Only cell values reach content.xml, with no styles part, column widths or row
            ' heights, whereas GemBox itself writes the formatting to ODS as well.
            Const office As String = "urn:oasis:names:tc:opendocument:xmlns:office:1.0"
            Const table As String = "urn:oasis:names:tc:opendocument:xmlns:table:1.0"
            Const text As String = "urn:oasis:names:tc:opendocument:xmlns:text:1.0"
            Using zip As New ZipArchive(New FileStream(fileName, FileMode.Create), ZipArchiveMode.Create)
                ' The mimetype entry comes first and uncompressed, as the format asks.
                Using w As New StreamWriter(zip.CreateEntry("mimetype", CompressionLevel.NoCompression).Open())
                    w.Write("application/vnd.oasis.opendocument.spreadsheet")
                End Using
                Using w As New StreamWriter(zip.CreateEntry("META-INF/manifest.xml").Open())
                    w.Write("<?xml version=""1.0"" encoding=""UTF-8""?><manifest:manifest xmlns:manifest=""urn:oasis:names:tc:opendocument:xmlns:manifest:1.0"" manifest:version=""1.2"">" &
                            "<manifest:file-entry manifest:full-path=""/"" manifest:media-type=""application/vnd.oasis.opendocument.spreadsheet""/>" &
                            "<manifest:file-entry manifest:full-path=""content.xml"" manifest:media-type=""text/xml""/></manifest:manifest>")
                End Using
                Using x As XmlWriter = XmlWriter.Create(zip.CreateEntry("content.xml").Open())
                    x.WriteStartElement("office", "document-content", office)
                    x.WriteAttributeString("xmlns", "table", Nothing, table)
                    x.WriteAttributeString("xmlns", "text", Nothing, text)
                    x.WriteAttributeString("office", "version", office, "1.2")
                    x.WriteStartElement("office", "body", office)
                    x.WriteStartElement("office", "spreadsheet", office)
                    For Each ws As ExcelWorksheet In Worksheets.List
                        x.WriteStartElement("table", "table", table)
                        x.WriteAttributeString("table", "name", table, ws.Name)
                        Dim used As CellRange = ws.GetUsedCellRange()
                        For r As Integer = 0 To used.LastRowIndex
                            x.WriteStartElement("table", "table-row", table)
                            For c As Integer = 0 To used.LastColumnIndex
                                Dim cell As ExcelCell = Nothing
                                ws.CellMap.TryGetValue(CLng(r) << 16 Or c, cell)
                                Dim v As Object = If(cell Is Nothing, Nothing, cell.Value)
                                x.WriteStartElement("table", "table-cell", table)
                                If v IsNot Nothing Then
                                    If Not TypeOf v Is String AndAlso TypeOf v Is IConvertible AndAlso IsNumeric(v) AndAlso Not TypeOf v Is Char Then
                                        x.WriteAttributeString("office", "value-type", office, "float")
                                        x.WriteAttributeString("office", "value", office, Convert.ToDouble(v).ToString(CultureInfo.InvariantCulture))
                                    Else
                                        x.WriteAttributeString("office", "value-type", office, "string")
                                    End If
                                    x.WriteElementString("text", "p", text, v.ToString())
                                End If
                                x.WriteEndElement()
                            Next
                            x.WriteEndElement()
                        Next
                        x.WriteEndElement()
                    Next
                    x.WriteEndElement()
                    x.WriteEndElement()
                    x.WriteEndElement()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Only cell values are read; fonts, borders, fills, row heights and column widths are not
        ''' loaded, whereas GemBox loads a file's formatting too.
        ''' </summary>
        Public Sub LoadXls(ByVal fileName As String)
            Dim wb As HSSFWorkbook
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                wb = New HSSFWorkbook(fs)
            End Using
            Worksheets.List.Clear()
            For i As Integer = 0 To wb.NumberOfSheets - 1
                Dim sh As ISheet = wb.GetSheetAt(i)
                Dim ws As ExcelWorksheet = Worksheets.Add(sh.SheetName)
                For Each r As IRow In sh
                    For Each c As ICell In r.Cells
                        Dim v As Object = CellValue(c, c.CellType)
                        If v IsNot Nothing Then ws.Cells(c.RowIndex, c.ColumnIndex).Value = v
                    Next
                Next
            Next
            If wb.NumberOfSheets > 0 Then Worksheets.ActiveWorksheet = Worksheets(wb.ActiveSheetIndex)
        End Sub

        Private Shared Function CellValue(ByVal c As ICell, ByVal t As CellType) As Object
            Select Case t
                Case CellType.Numeric : Return c.NumericCellValue
                Case CellType.String : Return If(c.StringCellValue = "", Nothing, c.StringCellValue)
                Case CellType.Boolean : Return c.BooleanCellValue
                Case CellType.Formula : Return CellValue(c, c.CachedFormulaResultType)
            End Select
            Return Nothing
        End Function
    End Class

    Public Class ExcelWorksheetCollection
        Friend ReadOnly List As New List(Of ExcelWorksheet)
        Public Property ActiveWorksheet As ExcelWorksheet

        Public Function Add(ByVal name As String) As ExcelWorksheet
            Dim ws As New ExcelWorksheet(name)
            List.Add(ws)
            If ActiveWorksheet Is Nothing Then ActiveWorksheet = ws
            Return ws
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As ExcelWorksheet
            Get
                Return List(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal name As String) As ExcelWorksheet
            Get
                Return List.Find(Function(w) String.Equals(w.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class ExcelWorksheet
        Friend ReadOnly Name As String
        Friend ReadOnly CellMap As New Dictionary(Of Long, ExcelCell)
        Public ReadOnly Property Cells As CellRange
        Public ReadOnly Property Rows As New ExcelRowCollection
        Public ReadOnly Property Columns As New ExcelColumnCollection

        Friend Sub New(ByVal name As String)
            Me.Name = name
            Cells = New CellRange(Me, -1, -1)
        End Sub

        Friend Function GetCell(ByVal row As Integer, ByVal col As Integer) As ExcelCell
            Dim key As Long = CLng(row) << 16 Or col
            Dim c As ExcelCell = Nothing
            If Not CellMap.TryGetValue(key, c) Then
                c = New ExcelCell(row, col)
                CellMap(key) = c
            End If
            Return c
        End Function

        ''' <summary>The range from A1 to the last row and column holding a value.</summary>
        Public Function GetUsedCellRange() As CellRange
            Dim lr As Integer = -1, lc As Integer = -1
            For Each c As ExcelCell In CellMap.Values
                If c.Value IsNot Nothing Then
                    lr = Math.Max(lr, c.Row)
                    lc = Math.Max(lc, c.Column)
                End If
            Next
            Return New CellRange(Me, lr, lc)
        End Function
    End Class

    Public Class CellRange
        Private ReadOnly sheet As ExcelWorksheet
        Public ReadOnly Property LastRowIndex As Integer
        Public ReadOnly Property LastColumnIndex As Integer

        Friend Sub New(ByVal sheet As ExcelWorksheet, ByVal lastRow As Integer, ByVal lastCol As Integer)
            Me.sheet = sheet
            LastRowIndex = lastRow
            LastColumnIndex = lastCol
        End Sub

        ''' <summary>Cell by name such as "A1" or "AB12".</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As ExcelCell
            Get
                Dim i As Integer = 0, col As Integer = 0
                name = name.Trim().ToUpperInvariant()
                While i < name.Length AndAlso Char.IsLetter(name(i))
                    col = col * 26 + (AscW(name(i)) - AscW("A"c) + 1)
                    i += 1
                End While
                Dim row As Integer
                If i = 0 OrElse Not Integer.TryParse(name.Substring(i), row) OrElse row < 1 Then
                    Throw New ArgumentException("Bad cell name: " & name)
                End If
                Return sheet.GetCell(row - 1, col - 1)
            End Get
        End Property
        ''' <summary>Cell by zero-based row and column.</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As ExcelCell
            Get
                Return sheet.GetCell(row, column)
            End Get
        End Property
    End Class

    Public Class ExcelCell
        Friend ReadOnly Row, Column As Integer
        Private val As Object
        Public ReadOnly Property Style As New CellStyle

        Friend Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row
            Column = col
        End Sub
        Public Property Value As Object
            Get
                Return val
            End Get
            Set(ByVal v As Object)
                val = If(TypeOf v Is DBNull, Nothing, v)
            End Set
        End Property
    End Class

    Public Class ExcelRow
        Public ReadOnly Property Style As New CellStyle
        Friend HeightSet As Boolean
        Private h As Integer = 255
        ''' <summary>Height in twips.</summary>
        Public Property Height As Integer
            Get
                Return h
            End Get
            Set(ByVal v As Integer)
                h = v
                HeightSet = True
            End Set
        End Property
    End Class

    Public Class ExcelColumn
        Public ReadOnly Property Style As New CellStyle
        Friend WidthSet, AutoFitSet As Boolean
        Private w As Integer = 2304
        ''' <summary>Width in 1/256 of a character.</summary>
        Public Property Width As Integer
            Get
                Return w
            End Get
            Set(ByVal v As Integer)
                w = v
                WidthSet = True
                AutoFitSet = False
            End Set
        End Property
        ''' <summary>Fits the width to the content when the file is written (a later Width wins).</summary>
        Public Sub AutoFit()
            AutoFitSet = True
        End Sub
    End Class

    Public Class ExcelRowCollection
        Friend ReadOnly Map As New SortedDictionary(Of Integer, ExcelRow)
        Default Public ReadOnly Property Item(ByVal index As Integer) As ExcelRow
            Get
                If Not Map.ContainsKey(index) Then Map(index) = New ExcelRow
                Return Map(index)
            End Get
        End Property
    End Class

    Public Class ExcelColumnCollection
        Friend ReadOnly Map As New SortedDictionary(Of Integer, ExcelColumn)
        Default Public ReadOnly Property Item(ByVal index As Integer) As ExcelColumn
            Get
                If Not Map.ContainsKey(index) Then Map(index) = New ExcelColumn
                Return Map(index)
            End Get
        End Property
    End Class

    ''' <summary>Style properties set on a cell, row or column, each with the moment it was set.</summary>
    Public Class CellStyle
        Private Shared clock As Long
        Friend ReadOnly Props As New Dictionary(Of String, KeyValuePair(Of Long, Object))

        Friend Sub SetProp(ByVal name As String, ByVal v As Object)
            clock += 1
            Props(name) = New KeyValuePair(Of Long, Object)(clock, v)
        End Sub
        Friend Function GetProp(ByVal name As String, ByVal dflt As Object) As Object
            Dim p As KeyValuePair(Of Long, Object) = Nothing
            Return If(Props.TryGetValue(name, p), p.Value, dflt)
        End Function

        Public ReadOnly Property Font As ExcelFont
            Get
                Return New ExcelFont(Me)
            End Get
        End Property
        Public ReadOnly Property Borders As CellBorders
            Get
                Return New CellBorders(Me)
            End Get
        End Property
        Public ReadOnly Property FillPattern As ExcelFillPattern
            Get
                Return New ExcelFillPattern(Me)
            End Get
        End Property
        Public Property HorizontalAlignment As HorizontalAlignmentStyle
            Get
                Return CType(GetProp("HAlign", HorizontalAlignmentStyle.General), HorizontalAlignmentStyle)
            End Get
            Set(ByVal v As HorizontalAlignmentStyle)
                SetProp("HAlign", v)
            End Set
        End Property
        Public Property VerticalAlignment As VerticalAlignmentStyle
            Get
                Return CType(GetProp("VAlign", 0), VerticalAlignmentStyle)
            End Get
            Set(ByVal v As VerticalAlignmentStyle)
                SetProp("VAlign", v)
            End Set
        End Property
    End Class

    Public Class ExcelFont
        Private ReadOnly s As CellStyle
        Friend Sub New(ByVal s As CellStyle)
            Me.s = s
        End Sub
        ''' <summary>700 bold, 400 normal.</summary>
        Public Property Weight As Integer
            Get
                Return CInt(s.GetProp("FontWeight", 400))
            End Get
            Set(ByVal v As Integer)
                s.SetProp("FontWeight", v)
            End Set
        End Property
        ''' <summary>Size in twips (200 = 10 pt).</summary>
        Public Property Size As Integer
            Get
                Return CInt(s.GetProp("FontSize", 200))
            End Get
            Set(ByVal v As Integer)
                s.SetProp("FontSize", v)
            End Set
        End Property
        Public Property Name As String
            Get
                Return CStr(s.GetProp("FontName", "Arial"))
            End Get
            Set(ByVal v As String)
                s.SetProp("FontName", v)
            End Set
        End Property
        Public Property Color As Color
            Get
                Return CType(s.GetProp("FontColor", Color.Empty), Color)
            End Get
            Set(ByVal v As Color)
                s.SetProp("FontColor", v)
            End Set
        End Property
    End Class

    Public Class CellBorders
        Private ReadOnly s As CellStyle
        Friend Sub New(ByVal s As CellStyle)
            Me.s = s
        End Sub
        Public Sub SetBorders(ByVal borders As MultipleBorders, ByVal lineColor As Color, ByVal style As LineStyle)
            For Each side As MultipleBorders In {MultipleBorders.Top, MultipleBorders.Bottom, MultipleBorders.Left, MultipleBorders.Right}
                If (borders And side) <> 0 Then s.SetProp("Border" & side.ToString(), Tuple.Create(lineColor, style))
            Next
        End Sub
    End Class

    Public Class ExcelFillPattern
        Private ReadOnly s As CellStyle
        Friend Sub New(ByVal s As CellStyle)
            Me.s = s
        End Sub
        ''' <summary>For a solid pattern the background colour is the one that shows.</summary>
        Public Sub SetPattern(ByVal pattern As FillPatternStyle, ByVal backgroundColor As Color, ByVal foregroundColor As Color)
            s.SetProp("Fill", Tuple.Create(pattern, backgroundColor, foregroundColor))
        End Sub
    End Class

    ''' <summary>Turns the model of one sheet into NPOI rows, cells, fonts and styles.</summary>
    Friend Class XlsWriter
        Private ReadOnly wb As HSSFWorkbook
        Private ReadOnly styles As New Dictionary(Of String, ICellStyle)
        Private ReadOnly fonts As New Dictionary(Of String, IFont)
        Private ReadOnly colours As New Dictionary(Of Integer, Short)
        Private nextSlot As Short = 63

        Friend Sub New(ByVal wb As HSSFWorkbook)
            Me.wb = wb
        End Sub

        Friend Sub WriteSheet(ByVal ws As ExcelWorksheet, ByVal sh As ISheet)
            Dim none As New CellStyle
            For Each kv In ws.Columns.Map
                If kv.Value.WidthSet Then sh.SetColumnWidth(kv.Key, Math.Min(kv.Value.Width, 255 * 256))
                If kv.Value.Style.Props.Count > 0 Then sh.SetDefaultColumnStyle(kv.Key, MakeStyle(kv.Value.Style, none, none))
            Next
            For Each kv In ws.Rows.Map
                Dim r As IRow = If(sh.GetRow(kv.Key), sh.CreateRow(kv.Key))
                If kv.Value.HeightSet Then r.Height = CShort(kv.Value.Height)
                If kv.Value.Style.Props.Count > 0 Then r.RowStyle = MakeStyle(kv.Value.Style, none, none)
            Next
            For Each c As ExcelCell In ws.CellMap.Values
                Dim r As IRow = If(sh.GetRow(c.Row), sh.CreateRow(c.Row))
                Dim nc As ICell = r.CreateCell(c.Column)
                Dim v As Object = c.Value
                If TypeOf v Is String Then
                    nc.SetCellValue(CStr(v))
                ElseIf TypeOf v Is Boolean Then
                    nc.SetCellValue(CBool(v))
                ElseIf v IsNot Nothing AndAlso (TypeOf v Is IConvertible AndAlso IsNumeric(v)) AndAlso Not TypeOf v Is Char Then
                    nc.SetCellValue(Convert.ToDouble(v))
                ElseIf v IsNot Nothing Then
                    nc.SetCellValue(v.ToString())
                End If
                Dim rs As CellStyle = If(ws.Rows.Map.ContainsKey(c.Row), ws.Rows.Map(c.Row).Style, none)
                Dim cs As CellStyle = If(ws.Columns.Map.ContainsKey(c.Column), ws.Columns.Map(c.Column).Style, none)
                nc.CellStyle = MakeStyle(c.Style, rs, cs)
            Next
            For Each kv In ws.Columns.Map
                If kv.Value.AutoFitSet Then sh.AutoSizeColumn(kv.Key)
            Next
        End Sub

        ' Per property, the value set last on the cell, its row or its column.
        Private Function MakeStyle(ByVal a As CellStyle, ByVal b As CellStyle, ByVal c As CellStyle) As ICellStyle
            Dim m As New SortedDictionary(Of String, KeyValuePair(Of Long, Object))
            For Each s As CellStyle In {a, b, c}
                For Each kv In s.Props
                    If Not m.ContainsKey(kv.Key) OrElse m(kv.Key).Key < kv.Value.Key Then m(kv.Key) = kv.Value
                Next
            Next
            Dim key As String = String.Join("|", m.Select(Function(kv) kv.Key & "=" & kv.Value.Value.ToString()))
            Dim st As ICellStyle = Nothing
            If styles.TryGetValue(key, st) Then Return st
            Dim g = Function(n As String, d As Object) If(m.ContainsKey(n), m(n).Value, d)
            st = wb.CreateCellStyle()
            st.SetFont(MakeFont(CStr(g("FontName", "Arial")), CInt(g("FontSize", 200)), CInt(g("FontWeight", 400)), CType(g("FontColor", Color.Empty), Color)))
            st.Alignment = CType(CInt(g("HAlign", 0)), HorizontalAlignment)
            If m.ContainsKey("VAlign") Then st.VerticalAlignment = VerticalAlignment.Center
            For Each side As String In {"Top", "Bottom", "Left", "Right"}
                If Not m.ContainsKey("Border" & side) Then Continue For
                Dim bd = CType(m("Border" & side).Value, Tuple(Of Color, LineStyle))
                Dim idx As Short = ColourIndex(bd.Item1, NPOI.HSSF.Util.HSSFColor.Black.Index)
                Select Case side
                    Case "Top" : st.BorderTop = BorderStyle.Thin : st.TopBorderColor = idx
                    Case "Bottom" : st.BorderBottom = BorderStyle.Thin : st.BottomBorderColor = idx
                    Case "Left" : st.BorderLeft = BorderStyle.Thin : st.LeftBorderColor = idx
                    Case "Right" : st.BorderRight = BorderStyle.Thin : st.RightBorderColor = idx
                End Select
            Next
            If m.ContainsKey("Fill") Then
                Dim f = CType(m("Fill").Value, Tuple(Of FillPatternStyle, Color, Color))
                If Not f.Item2.IsEmpty Then
                    st.FillPattern = FillPattern.SolidForeground
                    st.FillForegroundColor = ColourIndex(f.Item2, 0)
                End If
            End If
            styles(key) = st
            Return st
        End Function

        Private Function MakeFont(ByVal name As String, ByVal size As Integer, ByVal weight As Integer, ByVal col As Color) As IFont
            Dim key As String = String.Join("|", name, size, weight, col.ToArgb(), col.IsEmpty)
            Dim f As IFont = Nothing
            If fonts.TryGetValue(key, f) Then Return f
            f = wb.CreateFont()
            f.FontName = name
            f.FontHeight = size
            f.IsBold = weight >= 700
            If Not col.IsEmpty Then f.Color = ColourIndex(col, NPOI.HSSF.Util.HSSFColor.Black.Index)
            fonts(key) = f
            Return f
        End Function

        ' HSSF keeps 56 colours in a palette: use an exact match, else redefine a slot from the top down.
        Private Function ColourIndex(ByVal c As Color, ByVal dflt As Short) As Short
            If c.IsEmpty Then Return dflt
            Dim idx As Short
            If colours.TryGetValue(c.ToArgb(), idx) Then Return idx
            Dim pal As HSSFPalette = wb.GetCustomPalette()
            Dim found = pal.FindColor(c.R, c.G, c.B)
            If found IsNot Nothing Then
                idx = found.Indexed
            ElseIf nextSlot >= 8 Then
                idx = nextSlot
                pal.SetColorAtIndex(idx, c.R, c.G, c.B)
                nextSlot -= 1S
            Else
                idx = pal.FindSimilarColor(c.R, c.G, c.B).Indexed
            End If
            colours(c.ToArgb()) = idx
            Return idx
        End Function
    End Class

End Namespace
