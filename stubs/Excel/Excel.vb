' Stand-in for Excel's automation object model, which can't be had here: the members that the
' add-in calls late bound after CreateObject("Excel.Application") (ctrRefWords_CW.Read_excel):
' Application.Visible/Workbooks/Quit, Workbooks.Open, Workbook.ActiveSheet/Close,
' Worksheet.UsedRange/Cells/Range, Range.Address/Value/MergeCells/MergeArea/Cells/Count/Item/Offset.
' Open reads the whole workbook (.xls or .xlsx) with ExcelDataReader; nothing is written back.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports ExcelDataReader

<ProgId("Excel.Application")>
Public Class Application
    ''' <summary>
    ''' Visible starts as True in this stub, while Excel started by automation starts hidden.
    ''' </summary>
    Public Property Visible As Boolean = True
    Public ReadOnly Property Workbooks As New Workbooks

    Public Sub Quit()
        Workbooks.m_lstBooks.Clear()
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly m_lstBooks As New List(Of Workbook)

    ''' <summary>ブックを開く（全シートの値と結合セルを読み込み、ファイルは閉じる）。</summary>
    Public Function Open(Filename As String) As Workbook
        Dim wb As New Workbook(Me)
        Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(fs)
                Do
                    Dim ws As New Worksheet(reader.Name)
                    While reader.Read()
                        Dim aryRow(reader.FieldCount - 1) As Object
                        For intCol As Integer = 0 To reader.FieldCount - 1
                            aryRow(intCol) = reader.GetValue(intCol)
                        Next
                        ws.m_lstRows.Add(aryRow)
                    End While
                    If reader.MergeCells IsNot Nothing Then
                        For Each cr As CellRange In reader.MergeCells
                            ws.m_lstMerge.Add(New Range(ws, cr.FromRow + 1, cr.FromColumn + 1, cr.ToRow + 1, cr.ToColumn + 1))
                        Next
                    End If
                    wb.m_lstSheets.Add(ws)
                Loop While reader.NextResult()
            End Using
        End Using
        ' Only an .xlsx workbook's saved active tab is read here, so an .xls file always opens on
        ' its first sheet, whereas Excel restores the saved active sheet of either format.
        wb.m_intActive = Math.Min(GetActiveTab(Filename), wb.m_lstSheets.Count - 1)
        m_lstBooks.Add(wb)
        Return wb
    End Function

    ''' <summary>保存時にアクティブだったシートの番号（.xlsx の workbookView の activeTab。無ければ 0）。</summary>
    Private Shared Function GetActiveTab(strFile As String) As Integer
        Try
            Using zip As ZipArchive = ZipFile.OpenRead(strFile)
                Dim ent As ZipArchiveEntry = zip.GetEntry("xl/workbook.xml")
                If ent Is Nothing Then Return 0
                Using st As Stream = ent.Open()
                    Dim xView As XElement = XDocument.Load(st).Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "workbookView")
                    If xView IsNot Nothing AndAlso xView.Attribute("activeTab") IsNot Nothing Then Return CInt(xView.Attribute("activeTab").Value)
                End Using
            End Using
        Catch ex As InvalidDataException
            ' .xls（zipではない）
        End Try
        Return 0
    End Function
End Class

Public Class Workbook
    Friend ReadOnly m_lstSheets As New List(Of Worksheet)
    Friend m_intActive As Integer
    Private ReadOnly m_wbs As Workbooks

    Friend Sub New(wbs As Workbooks)
        m_wbs = wbs
    End Sub

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return m_lstSheets(m_intActive)
        End Get
    End Property

    ''' <summary>
    ''' SaveChanges is ignored and nothing is ever written, unlike Excel, which saves the book when
    ''' it is True.
    ''' </summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing)
        m_wbs.m_lstBooks.Remove(Me)
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly m_lstRows As New List(Of Object())
    Friend ReadOnly m_lstMerge As New List(Of Range)
    Public ReadOnly Property Name As String

    Friend Sub New(strName As String)
        Name = strName
    End Sub

    ''' <summary>セルの値（1 始まり。範囲外・空は Nothing）。</summary>
    Friend Function GetValue(intRow As Integer, intCol As Integer) As Object
        If intRow < 1 OrElse intRow > m_lstRows.Count Then Return Nothing
        Dim aryRow() As Object = m_lstRows(intRow - 1)
        If intCol < 1 OrElse intCol > aryRow.Length Then Return Nothing
        Return aryRow(intCol - 1)
    End Function

    ''' <summary>値のあるセルを囲む範囲（空のシートは A1）。</summary>
    Public ReadOnly Property UsedRange As Range
        Get
            Dim intR1 As Integer = 0, intC1 As Integer = 0, intR2 As Integer = 0, intC2 As Integer = 0
            For intRow As Integer = 1 To m_lstRows.Count
                For intCol As Integer = 1 To m_lstRows(intRow - 1).Length
                    If GetValue(intRow, intCol) Is Nothing Then Continue For
                    If intR1 = 0 OrElse intRow < intR1 Then intR1 = intRow
                    If intC1 = 0 OrElse intCol < intC1 Then intC1 = intCol
                    intR2 = Math.Max(intR2, intRow)
                    intC2 = Math.Max(intC2, intCol)
                Next
            Next
            If intR1 = 0 Then Return New Range(Me, 1, 1, 1, 1)
            Return New Range(Me, intR1, intC1, intR2, intC2)
        End Get
    End Property

    Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
        Get
            Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
        End Get
    End Property

    ''' <summary>"B2" や "A1:C3"（$ 付きも可）の範囲。</summary>
    Public ReadOnly Property Range(Cell1 As String) As Range
        Get
            Dim aryPart() As String = Cell1.Replace("$", "").Split(":"c)
            Dim m1 As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(aryPart(0), "^([A-Za-z]+)(\d+)$")
            Dim m2 As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(aryPart(aryPart.Length - 1), "^([A-Za-z]+)(\d+)$")
            If Not m1.Success OrElse Not m2.Success Then Throw New ArgumentException("Range: " & Cell1)
            Return New Range(Me, CInt(m1.Groups(2).Value), ColumnNo(m1.Groups(1).Value), CInt(m2.Groups(2).Value), ColumnNo(m2.Groups(1).Value))
        End Get
    End Property

    Private Shared Function ColumnNo(strCol As String) As Integer
        Dim intNo As Integer = 0
        For Each c As Char In strCol.ToUpper()
            intNo = intNo * 26 + (AscW(c) - AscW("A"c) + 1)
        Next
        Return intNo
    End Function
End Class

''' <summary>シート上の矩形範囲（行・列は 1 始まり）。</summary>
Public Class Range
    Private ReadOnly m_ws As Worksheet
    Private ReadOnly m_intR1, m_intC1, m_intR2, m_intC2 As Integer

    Friend Sub New(ws As Worksheet, intR1 As Integer, intC1 As Integer, intR2 As Integer, intC2 As Integer)
        m_ws = ws
        m_intR1 = intR1
        m_intC1 = intC1
        m_intR2 = intR2
        m_intC2 = intC2
    End Sub

    ''' <summary>左上のセルの値。</summary>
    Public ReadOnly Property Value As Object
        Get
            ' Only the top-left cell's value is returned, even for a multi-cell range, where Excel
            ' returns a two-dimensional array.
            Return m_ws.GetValue(m_intR1, m_intC1)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return (m_intR2 - m_intR1 + 1) * (m_intC2 - m_intC1 + 1)
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return Me
        End Get
    End Property

    ''' <summary>範囲内の Index 番目のセル（1 始まり、左から右・上から下の順）。</summary>
    Public ReadOnly Property Item(Index As Integer) As Range
        Get
            Dim intCols As Integer = m_intC2 - m_intC1 + 1
            Dim intRow As Integer = m_intR1 + (Index - 1) \ intCols
            Dim intCol As Integer = m_intC1 + (Index - 1) Mod intCols
            Return New Range(m_ws, intRow, intCol, intRow, intCol)
        End Get
    End Property

    ''' <summary>左上のセルを含む結合範囲（結合されていなければ左上のセル）。</summary>
    Public ReadOnly Property MergeArea As Range
        Get
            Dim rngM As Range = FindMerge()
            If rngM Is Nothing Then Return New Range(m_ws, m_intR1, m_intC1, m_intR1, m_intC1)
            Return rngM
        End Get
    End Property

    Public ReadOnly Property MergeCells As Boolean
        Get
            ' Only the top-left cell is checked, whereas Excel returns Null when a range mixes
            ' merged and unmerged cells.
            Return FindMerge() IsNot Nothing
        End Get
    End Property

    Private Function FindMerge() As Range
        Return m_ws.m_lstMerge.FirstOrDefault(Function(r) r.m_intR1 <= m_intR1 AndAlso m_intR1 <= r.m_intR2 AndAlso r.m_intC1 <= m_intC1 AndAlso m_intC1 <= r.m_intC2)
    End Function

    Public Function Offset(Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0) As Range
        ' No bounds check is made, unlike Excel, which raises an error when the offset leaves the
        ' sheet.
        Return New Range(m_ws, m_intR1 + RowOffset, m_intC1 + ColumnOffset, m_intR2 + RowOffset, m_intC2 + ColumnOffset)
    End Function

    ''' <summary>"A1" / "A1:C25" 形式の番地（既定は "$A$1" の絶対参照）。</summary>
    Public Function Address(Optional RowAbsolute As Boolean = True, Optional ColumnAbsolute As Boolean = True) As String
        Dim strAdr As String = CellAddress(m_intR1, m_intC1, RowAbsolute, ColumnAbsolute)
        If Count > 1 Then strAdr &= ":" & CellAddress(m_intR2, m_intC2, RowAbsolute, ColumnAbsolute)
        Return strAdr
    End Function

    Private Shared Function CellAddress(intRow As Integer, intCol As Integer, blnRowAbs As Boolean, blnColAbs As Boolean) As String
        Dim strCol As String = ""
        Do While intCol > 0
            strCol = ChrW(AscW("A"c) + (intCol - 1) Mod 26) & strCol
            intCol = (intCol - 1) \ 26
        Loop
        Return If(blnColAbs, "$", "") & strCol & If(blnRowAbs, "$", "") & intRow
    End Function
End Class
