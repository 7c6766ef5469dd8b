' STAND-IN for the Microsoft Excel object model (Microsoft.Office.Interop.Excel). Excel is a host
' program that cannot be had here; this plain stand-in holds only the members that
' UL_SampleReport_Rpt.FOR_EXCEL_DOWNLOAD calls, keeps the cells in memory and saves them as
' tab-separated text. It is not Excel.
Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Public Visible As Boolean
        Public ReadOnly Workbooks As New Workbooks

        Public Property Cells(ByVal Row As Integer, ByVal Col As Integer) As Object
            Get
                ' Returns a new detached Range, so formatting set through it is lost; Excel
                ' returns the range of that one cell.
                Return New Range
            End Get
            Set(ByVal Value As Object)
                Workbooks.Active.ActiveSheet.Values((Row, Col)) = Value
            End Set
        End Property

        Public Function Range(ByVal Address As String) As Range
            Return New Range
        End Function
    End Class

    Public Class Workbooks
        Public Active As Workbook

        Public Function Add() As Workbook
            Active = New Workbook
            Return Active
        End Function

        ''' <summary>
        ''' Ignores the path and returns the workbook last made by Add, where Excel opens the file.
        ''' </summary>
        Public Function Open(ByVal Path As String) As Workbook
            Return Active
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly ActiveSheet As New Worksheet

        Public Sub SaveAs(ByVal Path As String)
            Dim StrText As New System.Text.StringBuilder
            Dim IntRow As Integer = 1
            Dim IntCol As Integer = 1
            For Each Cell In ActiveSheet.Values
                While IntRow < Cell.Key.Row
                    StrText.AppendLine()
                    IntRow += 1
                    IntCol = 1
                End While
                While IntCol < Cell.Key.Col
                    StrText.Append(vbTab)
                    IntCol += 1
                End While
                StrText.Append(CStr(Cell.Value))
            Next
            System.IO.File.WriteAllText(Path, StrText.ToString())
        End Sub
    End Class

    Public Class Worksheet
        Public ReadOnly Values As New SortedDictionary(Of (Row As Integer, Col As Integer), Object)
        Public ReadOnly Columns As New Range
    End Class

    Public Class Range
        Public MergeCells As Boolean
        Public ReadOnly Font As New Font
        Public ReadOnly Style As Range = Me

        Public ReadOnly Property EntireRow() As Range
            Get
                Return Me
            End Get
        End Property

        Public Sub Merge()
        End Sub

        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Bold As Boolean
        Public Size As Integer
    End Class

End Namespace
