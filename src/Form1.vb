Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Namespace Pacientes
Public Class Form1

    Dim Conexion As New OleDbConnection
    ''' <summary>
    ''' Excel starts when the form is created, not when the export runs.
    ''' </summary>
    Dim m_Excel As New Excel.Application
    Dim FechaPrimera As Date
    Dim FechaUltima As Date
    ' Set once the export has rewritten the grid's dates to MM/dd/yyyy, until the next query.
    Dim FechasCambiadas As Boolean

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Conexion.Dispose()
        ' Exceptions are ignored because no workbook may be open when the form closes.
        Try
            CType(m_Excel.ActiveWorkbook, Excel._Workbook).Close()
        Catch
        End Try
        m_Excel.Quit()
        m_Excel = Nothing
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' A relative Data Source is resolved against the process's current directory.
            Conexion.ConnectionString = "Provider=Microsoft.ACE.OLEDB.16.0; Data Source=Pruebavisu.accdb"
            Conexion.Open()
            Mostrar()
            LLENAR()
        Catch ex As Exception
            MsgBox("No se conceto con la Base de Datos " & ex.Message, MsgBoxStyle.Critical, "Aviso")
        End Try

    End Sub

    Private Sub Mostrar()
        Dim adaptador As New OleDbDataAdapter
        Dim Datos As New DataSet
        Dim Consulta As String = "Select *From Pacientes"
        adaptador = New OleDbDataAdapter(Consulta, Conexion)
        Datos.Tables.Add("Pacientes")
        adaptador.Fill(Datos.Tables("Pacientes"))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        FechaPrimera = DateTimePicker1.Value
        FechaUltima = DateTimePicker2.Value
        Dim Consulta As String = "SELECT * FROM Pacientes  Where Column1 BETWEEN #" & FechaPrimera.ToString("MM/dd/yyyy") & "# AND #" & FechaUltima.ToString("MM/dd/yyyy") & "# AND NombreMedicion = ? ORDER BY Paciente ASC, FechaRecepcion ASC, Column1 ASC"
        Dim adaptador As New OleDbDataAdapter(Consulta, Conexion)
        ' OLE DB binds "?" markers by position and ignores the parameter name. Parameters must be
        ' added in the same order as the markers.
        adaptador.SelectCommand.Parameters.AddWithValue("@NombreMedicion", Me.ComboBox1.Text)
        Dim Datos As New DataSet

        adaptador.Fill(Datos)
        DataGridView1.DataSource = Datos.Tables(0)
        FechasCambiadas = False
        ' Without the placeholder new row, Rows.Count counts only data rows, and the export loops
        ' rely on that count.
        DataGridView1.AllowUserToAddRows = False

    End Sub

    Private Sub LLENAR()
        Dim adaptador As New OleDbDataAdapter("SELECT distinct NombreMedicion From Pacientes", Conexion)
        Dim Nombres As New DataTable
        adaptador.Fill(Nombres)
        ComboBox1.DataSource = Nombres
        ComboBox1.DisplayMember = "NombreMedicion"
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim i, FilGrid, Reng, MaxFilasEnColumna, FilaFechas As Integer
        Dim IndiceFila As Integer
        Dim iColPaciente, iColValor, iColNombre, iCol, UltimaFilaExcel As Integer
        Dim PArr As String
        Dim Pexcel As String
        Dim StrIndicador As String
        Dim j, FilaInicio, FilasEnColumna As Integer
        Dim UltimaFechaMedicionAntes As Date

        If DataGridView1.Rows.Count < 1 Then
            ' An empty grid runs the query instead of exporting, so the export needs a second
            ' click.
            Button1_Click(Me, Nothing)
        Else

            Dim iFechamedicion As Integer 'Indice Columna FechaMEdicion
            'enconntrar columna en DGV donde está el dato de PACIENTE
            For j = 0 To DataGridView1.Columns.Count - 1
                If DataGridView1.Columns(j).HeaderText = "FechaRecepcion" Then
                    iFechamedicion = j
                End If
                If DataGridView1.Columns(j).HeaderText = "Paciente" Then
                    iColPaciente = j
                End If
                If DataGridView1.Columns(j).HeaderText = "VALOR" Then
                    iColValor = j
                End If
                If DataGridView1.Columns(j).HeaderText = "NombreMedicion" Then
                    iColNombre = j
                End If
            Next

            'Primero Cambiar Formato a la Fecha de Medición en el DataGridView de "dd/MM/yyyy" a "MM/dd/yyyy"
            If Not FechasCambiadas Then CambiarFechaMedicion(iFechamedicion)
            FechasCambiadas = True

            'Ordenar el DGV con todos los datos por Paciente y por Fecha de Medición
            OrdenarDGV(iColPaciente, iFechamedicion)


            m_Excel.Visible = True
            'A partir de la Fila de INDICADORES

            m_Excel.Workbooks.Open("C:\Users\usuario1\Desktop\Formato.xlsx")
            m_Excel.Visible = False
            FilGrid = FilaInicio
            UltimaFilaExcel = 1
            FilaFechas = 1

            Pexcel = Nothing
            UltimaFechaMedicionAntes = FechaPrimera

            ' Column A is cleared before the new patient labels are written.
            m_Excel.Columns("A:A").Select()  'Seleccionar columna
            m_Excel.Selection.ClearContents()  'Borrar todo contenido

            ' Row 1 holds "Date" in column A, then one column per day from FechaPrimera to
            ' FechaUltima inclusive. For example, the 1st to the 3rd fills columns B, C and D.
            m_Excel.Cells(FilaFechas, 1) = "Date"
            Reng = 2

            'Este CiclopAra poner las Fechas 
            Do While UltimaFechaMedicionAntes <= FechaUltima
                m_Excel.Cells(FilaFechas, Reng) = UltimaFechaMedicionAntes
                Reng = Reng + 1
                UltimaFechaMedicionAntes = UltimaFechaMedicionAntes.AddDays(1)
            Loop

            'Empecemos a recorrer todase las filas del data, desde el inicio de la medición

            Do While (FilGrid < DataGridView1.Rows.Count)

                'Buscar en la Fila de fechas de excel (columnas 2-200) la celda
                'que coteja con la fecha de medicion
                Reng = 2
                ' Searches header columns 2 through 200. The match is on the cell's displayed
                ' text, so the header format must show the same MM/dd/yyyy text as the grid. If
                ' nothing matches, iCol keeps its previous value.
                Do
                    Pexcel = m_Excel.Cells(FilaFechas, Reng).Text
                    'encontró la misma Fecha para ese paciente en el gridview y en Excel
                    If Pexcel = DataGridView1.Item(iFechamedicion, FilGrid).Value Then
                        iCol = Reng
                        Exit Do
                    Else
                        Reng = Reng + 1
                    End If
                Loop Until Reng > 200
                PArr = Pexcel
                i = 0
                'Nuevo Paciente
                StrIndicador = DataGridView1.Item(iColPaciente, FilGrid).Value.ToString
                ' Counts this patient's rows from FilGrid to the end. The count only equals the
                ' block size because OrdenarDGV has made each patient's rows contiguous.
                For IndiceFila = FilGrid To DataGridView1.Rows.Count - 1
                    'hay indicador iguales a la traté de hacerlo un índice
                    If DataGridView1.Item(iColPaciente, IndiceFila).Value.ToString = StrIndicador Then
                        'la cantidad de indicadores que hay en el data gridview
                        i = i + 1
                    End If

                Next
                'Indicador
                UltimaFilaExcel = UltimaFilaExcel + 2
                ' Each patient block starts two rows below the previous one, with the patient in
                ' column A and the measurement name on the next row.
                m_Excel.Cells(UltimaFilaExcel, 1) = StrIndicador

                m_Excel.Cells(UltimaFilaExcel + 1, 1) = DataGridView1.Item(iColNombre, FilGrid).Value

                'GuardarUltimo renglo antes del indicador para poder regresar la columna que se va a recorrer

                FilasEnColumna = 0
                MaxFilasEnColumna = 0
                FilaInicio = UltimaFilaExcel
                'FilGrid cuenta todos los renglones que hay con un mismo indicador
                For j = FilGrid To FilGrid + i - 1

                    m_Excel.Cells(UltimaFilaExcel, iCol) = DataGridView1.Item(iColValor, FilGrid).Value

                    FilasEnColumna = FilasEnColumna + 1
                    If FilasEnColumna > MaxFilasEnColumna Then
                        MaxFilasEnColumna = FilasEnColumna
                    End If
                    FilGrid = FilGrid + 1
                    UltimaFilaExcel = UltimaFilaExcel + 1
                    ' After the last grid row is written, the method stops here, before the next
                    ' row is read.
                    If FilGrid = DataGridView1.Rows.Count Then
                        m_Excel.Visible = True
                        Exit Sub
                    End If
                    'Fecha siguiente
                    Pexcel = DataGridView1.Item(iFechamedicion, FilGrid).Value
                    'checar si hay medición de varios días contínuos  antes del siguiente renglón
                    Do While PrepararFecha(Pexcel) <> PrepararFecha(PArr)
                        'regresar la fila a la Colunma de la Fecha-18-9-2018-
                        Reng = Reng + 1
                        m_Excel.Cells(FilaFechas, Reng).select()

                        PArr = m_Excel.ActiveCell.Value()
                        If PArr = "" Then
                            Exit For
                        End If

                        UltimaFilaExcel = FilaInicio

                        FilasEnColumna = 0
                        iCol = Reng
                    Loop
                Next
                i = 0
                ' The next block starts below this patient's tallest column of values.
                UltimaFilaExcel = FilaInicio + (MaxFilasEnColumna)

            Loop

            m_Excel.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Rewrites each date cell in place from day/month/year text to MM/dd/yyyy with two-digit month
    ''' and day, so "5/3/2024" becomes "03/05/2024". The cell must hold text with two slashes and
    ''' numeric parts, or Substring or CInt throws.
    ''' </summary>
    Private Sub CambiarFechaMedicion(ColumnaFecha As Integer)
        'Poner Columna de Fechas a formato mes/día/año
        Dim Dia, Mes, Año, FechaCompleta As String
        Dim PosicionBarra As Integer
        For i = 0 To DataGridView1.Rows.Count - 1

            'Sacar manualmente el día, el mes y el año de la fecha original
            FechaCompleta = DataGridView1.Item(ColumnaFecha, i).Value
            PosicionBarra = FechaCompleta.IndexOf("/")
            Dia = FechaCompleta.Substring(0, PosicionBarra)
            Mes = FechaCompleta.Substring(PosicionBarra + 1, FechaCompleta.LastIndexOf("/") - PosicionBarra - 1)
            Año = FechaCompleta.Substring(FechaCompleta.LastIndexOf("/") + 1)

            'Necesito que cada valor de Mes, Día tenga formato "00"
            DataGridView1.Item(ColumnaFecha, i).Value = String.Format("{0:00}", CInt(Mes)) & "/" & String.Format("{0:00}", CInt(Dia)) & "/" & Año
        Next
    End Sub

    ''' <summary>
    ''' Bubble sort on the patient name followed by the yyyyMMdd key, compared as strings. It swaps
    ''' the cell values one column at a time, so the rows must already be in MM/dd/yyyy form.
    ''' </summary>
    Private Sub OrdenarDGV(ColumnaPaciente As Integer, ColumnaFecha As Integer)
        Dim Codigo1 As String
        Dim Codigo2 As String
        Dim RenglonT(DataGridView1.Columns.Count - 1) As String
        Dim HuboCambio As Boolean
        Dim iColumna As Integer
        Dim iRenglon As Integer

        HuboCambio = True

        ' Passes repeat until one full pass makes no swap.
        While HuboCambio = True

            HuboCambio = False

            For iRenglon = 0 To DataGridView1.Rows.Count - 2

                ' Construir Código de dos renglones consecutivos.  Código tiene que ser el nombre del Paciente más la Fecha de Medición
                'Me fijo en la columna de Paciente y de Fechas
                Codigo1 = PrepararCodigo(DataGridView1.Item(ColumnaPaciente, iRenglon).Value, DataGridView1.Item(ColumnaFecha, iRenglon).Value)

                Codigo2 = PrepararCodigo(DataGridView1.Item(ColumnaPaciente, iRenglon + 1).Value, DataGridView1.Item(ColumnaFecha, iRenglon + 1).Value)

                'Voy a ordenarlos de acuerdo al la primer letra
                If Codigo1 > Codigo2 Then

                    For iColumna = 0 To DataGridView1.Columns.Count - 1
                        'cuento todas las columnas lo que hay en Fila guardox
                        RenglonT(iColumna) = DataGridView1.Item(iColumna, iRenglon).Value
                    Next

                    For iColumna = 0 To DataGridView1.Columns.Count - 1

                        DataGridView1.Item(iColumna, iRenglon).Value = DataGridView1.Item(iColumna, iRenglon + 1).Value
                    Next

                    For iColumna = 0 To DataGridView1.Columns.Count - 1

                        DataGridView1.Item(iColumna, iRenglon + 1).Value = RenglonT(iColumna)
                    Next
                    HuboCambio = True
                End If

            Next
        End While

    End Sub

    ''' <summary>
    ''' Expects the MM/dd/yyyy text written by CambiarFechaMedicion, so the first part is the month.
    ''' It returns year, month, day as one string: "03/05/2024" gives "20240305", which sorts
    ''' correctly as text. At least four characters must follow the last slash, and anything after
    ''' them is dropped.
    ''' </summary>
    Private Function PrepararFecha(FechaCompleta As String) As String
        Dim Dia, Mes, Año As String
        Dim PosicionBarra As Integer

        'Sacar manualmente el mes, el día y el año de la fecha
        PosicionBarra = FechaCompleta.IndexOf("/")
        Mes = FechaCompleta.Substring(0, PosicionBarra)
        Dia = FechaCompleta.Substring(PosicionBarra + 1, FechaCompleta.LastIndexOf("/") - PosicionBarra - 1)
        Año = FechaCompleta.Substring(FechaCompleta.LastIndexOf("/") + 1, 4)
        '        Year, month, day.  Month and day puestos a mano con ceros para completar dos dígitos
        Return Año & Mes & Dia
    End Function

    Private Function PrepararCodigo(Paciente As String, FechaMedicion As String) As String
        '        Year, month, day.  Month and day puestos a mano con ceros para completar dos dígitos
        PrepararCodigo = Paciente & PrepararFecha(FechaMedicion)
    End Function
End Class
End Namespace
