' Stand-in for Excel, which VeriVane drives through CreateObject("Excel.Application") to fill its
' report templates. It is not Excel: it offers only the members the program calls and hands the
' workbook to NPOI, which reads and writes real .xls files. The program's paths are Windows paths
' (C:\VeriVane_Version_2.0.0\...); as Excel on Windows would find them on drive C:, this stand-in
' finds them under the folder the program was started in.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

<ProgId("Excel.Application"), ComVisible(True)>
Public Class Application
    Public Property Visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks()

    ''' <summary>A drive path, such as C:\a\b.xls, as a path under the current folder.</summary>
    Friend Shared Function LocalPath(ByVal path As String) As String
        If path Like "[A-Za-z]:\*" Then path = path.Substring(3)
        Return IO.Path.Combine(Environment.CurrentDirectory, path.Replace("\"c, "/"c))
    End Function
End Class

Public Class Workbooks
    Public Function Open(ByVal fileName As String) As Workbook
        Using stream = File.OpenRead(Application.LocalPath(fileName))
            Return New Workbook(New HSSFWorkbook(stream))
        End Using
    End Function
End Class

Public Class Workbook
    Private ReadOnly Book As HSSFWorkbook

    Friend Sub New(ByVal book As HSSFWorkbook)
        Me.Book = book
    End Sub

    ''' <summary>The sheet at a 1-based index, as Excel counts them.</summary>
    Public Function Worksheets(ByVal index As Integer) As Worksheet
        Return New Worksheet(Book.GetSheetAt(index - 1))
    End Function

    Public Sub SaveAs(ByVal fileName As String, Optional ByVal fileFormat As Object = Nothing)
        Using stream = File.Create(Application.LocalPath(fileName))
            Book.Write(stream)
        End Using
    End Sub
End Class

Public Class Worksheet
    Private ReadOnly Sheet As ISheet

    Friend Sub New(ByVal sheet As ISheet)
        Me.Sheet = sheet
    End Sub

    ''' <summary>One cell, named as in "B12".</summary>
    Public Function Range(ByVal cell As String) As Range
        Dim reference As New CellReference(cell)
        Dim row = If(Sheet.GetRow(reference.Row), Sheet.CreateRow(reference.Row))
        Return New Range(If(row.GetCell(reference.Col), row.CreateCell(reference.Col)))
    End Function
End Class

Public Class Range
    Private ReadOnly Cell As ICell

    Friend Sub New(ByVal cell As ICell)
        Me.Cell = cell
    End Sub

    ''' <summary>
    ''' Numbers are stored as numbers and other values as text; like Excel, text that reads as a
    ''' number in the current culture is stored as that number.
    ''' </summary>
    Public Property Value As Object
        Get
            Select Case Cell.CellType
                Case CellType.Numeric : Return Cell.NumericCellValue
                Case CellType.String : Return Cell.StringCellValue
                Case Else : Return Nothing
            End Select
        End Get
        Set(ByVal value As Object)
            Dim number As Double
            If value Is Nothing Then
                Cell.SetCellValue(CStr(Nothing))
            ElseIf TypeOf value Is String AndAlso Not Double.TryParse(CStr(value), number) Then
                Cell.SetCellValue(CStr(value))
            ElseIf TypeOf value Is Boolean Then
                Cell.SetCellValue(CBool(value))
            Else
                Cell.SetCellValue(CDbl(value))
            End If
        End Set
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(Cell)
        End Get
    End Property
End Class

Public Class Font
    Private ReadOnly Cell As ICell

    Friend Sub New(ByVal cell As ICell)
        Me.Cell = cell
    End Sub

    Public Property Bold As Boolean
        Get
            Return Current().IsBold
        End Get
        Set(ByVal value As Boolean)
            Change(Sub(f) f.IsBold = value)
        End Set
    End Property

    Public Property Italic As Boolean
        Get
            Return Current().IsItalic
        End Get
        Set(ByVal value As Boolean)
            Change(Sub(f) f.IsItalic = value)
        End Set
    End Property

    Public Property Size As Double
        Get
            Return Current().FontHeightInPoints
        End Get
        Set(ByVal value As Double)
            Change(Sub(f) f.FontHeightInPoints = value)
        End Set
    End Property

    ''' <summary>Excel's palette index: 3 is red. The .xls palette numbers it 7 higher.</summary>
    Public Property ColorIndex As Integer
        Get
            Return Current().Color - 7
        End Get
        Set(ByVal value As Integer)
            Change(Sub(f) f.Color = CShort(value + 7))
        End Set
    End Property

    Private Function Current() As IFont
        Return Cell.CellStyle.GetFont(Cell.Sheet.Workbook)
    End Function

    ''' <summary>Gives the cell a style of its own with a copy of its font, changed.</summary>
    Private Sub Change(ByVal edit As Action(Of IFont))
        Dim book = Cell.Sheet.Workbook
        Dim old = Current()
        Dim font = book.CreateFont()
        font.FontName = old.FontName
        font.FontHeightInPoints = old.FontHeightInPoints
        font.IsBold = old.IsBold
        font.IsItalic = old.IsItalic
        font.Color = old.Color
        edit(font)
        Dim style = book.CreateCellStyle()
        style.CloneStyleFrom(Cell.CellStyle)
        style.SetFont(font)
        Cell.CellStyle = style
    End Sub
End Class
