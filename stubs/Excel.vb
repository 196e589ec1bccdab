' Plain stand-in for Excel, a host program that is not to be had here, with only what Form1
' calls. A workbook is one sheet of cells kept in memory; showing the application prints the
' sheet's used rows, tab-separated, on standard output.
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Private m_Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property ActiveWorkbook As Workbook
        Public Property Selection As Range
        Public Property ActiveCell As Range

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 0, 0)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 0, 0)
            End Get
        End Property

        ''' <summary>Ends the application: its workbook closes unsaved.</summary>
        Public Sub Quit()
            ActiveWorkbook = Nothing
        End Sub

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                m_Visible = value
                If value AndAlso ActiveWorkbook IsNot Nothing Then ActiveWorkbook.Mostrar()
            End Set
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly Excel As Application

        Friend Sub New(Excel As Application)
            Me.Excel = Excel
        End Sub

        ''' <summary>There is no template file here to read: the workbook opens with an empty sheet.</summary>
        Public Function Open(Filename As String) As Workbook
            Excel.ActiveWorkbook = New Workbook(Excel)
            Return Excel.ActiveWorkbook
        End Function
    End Class

    Public Interface _Workbook
        Sub Close()
    End Interface

    Public Class Workbook
        Implements _Workbook

        Private ReadOnly Excel As Application
        Friend ReadOnly Celdas As New Dictionary(Of (Integer, Integer), Object)

        Friend Sub New(Excel As Application)
            Me.Excel = Excel
        End Sub

        Public Sub Close() Implements _Workbook.Close
            If Excel.ActiveWorkbook Is Me Then Excel.ActiveWorkbook = Nothing
        End Sub

        Friend Sub Mostrar()
            Dim Filas = 0, Columnas = 0
            For Each Celda In Celdas.Keys
                Filas = Math.Max(Filas, Celda.Item1)
                Columnas = Math.Max(Columnas, Celda.Item2)
            Next
            For Fila = 1 To Filas
                Dim Textos(Columnas - 1) As String
                For Columna = 1 To Columnas
                    Textos(Columna - 1) = New Range(Excel, Fila, Columna).Text
                Next
                Console.WriteLine(String.Join(vbTab, Textos))
            Next
        End Sub
    End Class

    ''' <summary>A cell (Row and Column set), a column (Row 0) or the whole sheet (both 0).</summary>
    Public Class Range
        Private ReadOnly Excel As Application
        Private ReadOnly Row, Column As Integer

        Friend Sub New(Excel As Application, Row As Integer, Column As Integer)
            Me.Excel = Excel
            Me.Row = Row
            Me.Column = Column
        End Sub

        ''' <summary>
        ''' Cells(r, c) is a cell: reading gives its Range, assigning writes its value.
        ''' A single argument names a column, as in Columns("A:A").
        ''' </summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                If ColumnIndex Is Nothing Then Return New Range(Excel, 0, Asc(CStr(RowIndex).ToUpper()) - Asc("A") + 1)
                Return New Range(Excel, CInt(RowIndex), CInt(ColumnIndex))
            End Get
            Set(value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim Dato As Object = Nothing
                Excel.ActiveWorkbook.Celdas.TryGetValue((Row, Column), Dato)
                Return Dato
            End Get
            Set(value As Object)
                Excel.ActiveWorkbook.Celdas((Row, Column)) = value
            End Set
        End Property

        ''' <summary>A date shows as MM/dd/yyyy, the format of the workbook's header row.</summary>
        Public ReadOnly Property Text As String
            Get
                If TypeOf Value Is Date Then Return CDate(Value).ToString("MM\/dd\/yyyy")
                Return Convert.ToString(Value)
            End Get
        End Property

        Public Sub [Select]()
            Excel.Selection = Me
            If Row > 0 AndAlso Column > 0 Then Excel.ActiveCell = Me
        End Sub

        Public Sub ClearContents()
            For Each Celda In Excel.ActiveWorkbook.Celdas.Keys.ToList()
                If (Row = 0 OrElse Celda.Item1 = Row) AndAlso (Column = 0 OrElse Celda.Item2 = Column) Then
                    Excel.ActiveWorkbook.Celdas.Remove(Celda)
                End If
            Next
        End Sub
    End Class
End Namespace
