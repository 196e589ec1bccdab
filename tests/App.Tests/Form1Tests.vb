Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports Xunit

Public Class Form1Tests

    ''' <summary>
    ''' Makes Pruebavisu.accdb from src/Pruebavisu.sql in a new folder, made the current directory,
    ''' with rows of Pacientes given as patient, measurement, date, value.
    ''' </summary>
    Private Shared Sub CrearBase(ParamArray Filas As Object()())
        ' A new random folder under the temp path becomes the current directory, so the relative
        ' Data Source below creates a file that no other test shares.
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        ' FailIfMissing is not set here, so SQLite creates the file; only the name follows Access,
        ' the content is SQLite.
        Using Conexion As New SqliteConnection("Data Source=Pruebavisu.accdb")
            Conexion.Open()
            ' The schema script is read from the test binary's folder, because the current
            ' directory was just moved to the empty folder.
            Using Esquema As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pruebavisu.sql")), Conexion)
                Esquema.ExecuteNonQuery()
            End Using
            For Each Fila In Filas
                Using Insertar As New SqliteCommand("INSERT INTO Pacientes (Paciente, NombreMedicion, FechaRecepcion, Column1, VALOR) VALUES (?, ?, ?, ?, ?)", Conexion)
                    For Each Valor In {Fila(0), Fila(1), CDate(Fila(2)).ToString("d\/M\/yyyy"), CDate(Fila(2)).ToString("yyyy-MM-dd"), Fila(3)}
                        ' The parameters have no names, so they bind by position to the five ?
                        ' markers.
                        Insertar.Parameters.Add(New SqliteParameter With {.Value = Valor})
                    Next
                    Insertar.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Private Shared Function Abrir(Desde As Date, Hasta As Date) As Pacientes.Form1
        Dim Forma As New Pacientes.Form1()
        ' Show raises the form's Load event before the date pickers are set.
        Forma.Show()
        Buscar(Of DateTimePicker)(Forma, "DateTimePicker1").Value = Desde
        Buscar(Of DateTimePicker)(Forma, "DateTimePicker2").Value = Hasta
        Return Forma
    End Function

    Private Shared Function Buscar(Of T As Control)(Forma As Form, Nombre As String) As T
        ' Find also searches nested containers; the (0) index throws if no control has that name.
        Return CType(Forma.Controls.Find(Nombre, True)(0), T)
    End Function

    Private Shared Function Pulsar(Forma As Form, Boton As String) As String
        ' Console output is redirected for the click alone, and the Finally block restores it even
        ' when the click throws.
        Dim Salida As New StringWriter(), Consola = Console.Out
        Console.SetOut(Salida)
        Try
            Buscar(Of Button)(Forma, Boton).PerformClick()
        Finally
            Console.SetOut(Consola)
        End Try
        Return Salida.ToString()
    End Function

    Private Shared Function Filas(Forma As Form) As String()
        Dim Rejilla = Buscar(Of DataGridView)(Forma, "DataGridView1")
        ' Each grid row becomes "patient date value", with the date as the grid shows it, for
        ' example "Ana 14/12/2026 90".
        Return Enumerable.Range(0, Rejilla.Rows.Count).Select(Function(r) String.Join(" ", Rejilla.Item("Paciente", r).Value, Rejilla.Item("FechaRecepcion", r).Value, Rejilla.Item("VALOR", r).Value)).ToArray()
    End Function

    ''' <summary>Row Fila (1-based) of the sheet that Button2 printed: column A, then each value as date=value.</summary>
    Private Shared Function Bloque(Hoja As String, Fila As Integer) As String
        ' Row 1 of the sheet holds the header dates that Bloque pairs with each value below it.
        Dim Celdas = Hoja.Split({Environment.NewLine}, StringSplitOptions.None).Select(Function(l) l.Split(ControlChars.Tab)).ToArray()
        ' Cell 0 is kept as it is, empty cells are dropped, and each other cell gets its header
        ' date: header "Date, 12/14/2026" over row "Ana, 90" gives "Ana 12/14/2026=90".
        Return String.Join(" ", Celdas(Fila - 1).Select(Function(c, i) If(i = 0, c, If(c = "", Nothing, Celdas(0)(i) & "=" & c))).Where(Function(c) c IsNot Nothing))
    End Function

    <Fact>
    Public Sub ExportPutsEachValueUnderItsDateInItsPatientBlock()
        ' Beto has no value for 12/15, so his row must leave that date's cell empty.
        CrearBase({"Ana", "Glucosa", #12/14/2026#, 90}, {"Ana", "Glucosa", #12/15/2026#, 95}, {"Ana", "Glucosa", #12/16/2026#, 99},
                  {"Beto", "Glucosa", #12/14/2026#, 101}, {"Beto", "Glucosa", #12/16/2026#, 102}, {"Carla", "Glucosa", #12/15/2026#, 88})
        Using Forma = Abrir(#10/16/2026#, #12/16/2026#)
            Pulsar(Forma, "Button1")
            Dim Hoja = Pulsar(Forma, "Button2")
            ' The header starts at the first picker's date, one column per day: 10/16/2026, then
            ' 10/17/2026.
            Assert.StartsWith("Date" & ControlChars.Tab & "10/16/2026" & ControlChars.Tab & "10/17/2026", Hoja)
            ' Patient blocks start three rows apart (3, 6, 9), and the measurement name sits on
            ' the row below each patient.
            Assert.Equal("Ana 12/14/2026=90 12/15/2026=95 12/16/2026=99", Bloque(Hoja, 3))
            Assert.Equal("Glucosa", Bloque(Hoja, 4))
            Assert.Equal("Beto 12/14/2026=101 12/16/2026=102", Bloque(Hoja, 6))
            Assert.Equal("Carla 12/15/2026=88", Bloque(Hoja, 9))
            Assert.Equal("Glucosa", Bloque(Hoja, 10))
            ' A second export, with no query between, writes the same sheet again.
            Assert.EndsWith(Hoja, Pulsar(Forma, "Button2"))
            Forma.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ExportSortsEachPatientsRowsByDate()
        CrearBase({"Ana", "Glucosa", #1/2/2027#, 1}, {"Ana", "Glucosa", #12/30/2026#, 2})
        Using Forma = Abrir(#12/29/2026#, #1/3/2027#)
            Pulsar(Forma, "Button1")
            ' The grid lists 2/1/2027 before 30/12/2026, while the exported row below puts
            ' 12/30/2026 first.
            Assert.Equal({"Ana 2/1/2027 1", "Ana 30/12/2026 2"}, Filas(Forma))
            Assert.Equal("Ana 12/30/2026=2 01/02/2027=1", Bloque(Pulsar(Forma, "Button2"), 3))
        End Using
    End Sub

    <Fact>
    Public Sub ExportOfAnEmptyGridRunsTheQuery()
        CrearBase({"Ana", "Glucosa", #12/14/2026#, 90})
        Using Forma = Abrir(#12/1/2026#, #12/31/2026#)
            ' With no query run yet, the export prints nothing but fills the grid.
            Assert.Equal("", Pulsar(Forma, "Button2"))
            Assert.Equal({"Ana 14/12/2026 90"}, Filas(Forma))
        End Using
    End Sub

    <Fact>
    Public Sub LoadListsEachMeasurementNameOnce()
        CrearBase({"Ana", "Glucosa", #12/14/2026#, 90}, {"Beto", "Glucosa", #12/14/2026#, 101}, {"Ana", "Presion", #12/15/2026#, 120})
        Using Forma = Abrir(#12/1/2026#, #12/31/2026#)
            Dim Lista = Buscar(Of ComboBox)(Forma, "ComboBox1")
            ' The items are sorted before comparing, so only the names and their count are
            ' checked.
            Assert.Equal({"Glucosa", "Presion"}, Lista.Items.Cast(Of Object)().Select(Function(i) Lista.GetItemText(i)).OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub QueryShowsTheChosenMeasurementInsideTheDates()
        ' 11/30/2026 and 1/1/2027 fall just outside the range, 12/1 and 12/31 lie on its bounds,
        ' and Presion is excluded by the chosen measurement.
        CrearBase({"Beto", "Glucosa", #12/31/2026#, 101}, {"Ana", "Glucosa", #12/1/2026#, 90}, {"Ana", "Glucosa", #1/1/2027#, 91},
                  {"Ana", "Glucosa", #11/30/2026#, 89}, {"Ana", "Presion", #12/15/2026#, 120})
        Using Forma = Abrir(#12/1/2026#, #12/31/2026#)
            Dim Lista = Buscar(Of ComboBox)(Forma, "ComboBox1")
            Lista.SelectedIndex = Lista.FindStringExact("Glucosa")
            Pulsar(Forma, "Button1")
            ' Both rows on the range's bounds are kept.
            Assert.Equal({"Ana 1/12/2026 90", "Beto 31/12/2026 101"}, Filas(Forma))
        End Using
    End Sub
End Class
