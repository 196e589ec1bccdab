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
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        Using Conexion As New SqliteConnection("Data Source=Pruebavisu.accdb")
            Conexion.Open()
            Using Esquema As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pruebavisu.sql")), Conexion)
                Esquema.ExecuteNonQuery()
            End Using
            For Each Fila In Filas
                Using Insertar As New SqliteCommand("INSERT INTO Pacientes (Paciente, NombreMedicion, FechaRecepcion, Column1, VALOR) VALUES (?, ?, ?, ?, ?)", Conexion)
                    For Each Valor In {Fila(0), Fila(1), CDate(Fila(2)).ToString("d\/M\/yyyy"), CDate(Fila(2)).ToString("yyyy-MM-dd"), Fila(3)}
                        Insertar.Parameters.Add(New SqliteParameter With {.Value = Valor})
                    Next
                    Insertar.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Private Shared Function Abrir(Desde As Date, Hasta As Date) As Pacientes.Form1
        Dim Forma As New Pacientes.Form1()
        Forma.Show()
        Buscar(Of DateTimePicker)(Forma, "DateTimePicker1").Value = Desde
        Buscar(Of DateTimePicker)(Forma, "DateTimePicker2").Value = Hasta
        Return Forma
    End Function

    Private Shared Function Buscar(Of T As Control)(Forma As Form, Nombre As String) As T
        Return CType(Forma.Controls.Find(Nombre, True)(0), T)
    End Function

    Private Shared Function Pulsar(Forma As Form, Boton As String) As String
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
        Return Enumerable.Range(0, Rejilla.Rows.Count).Select(Function(r) String.Join(" ", Rejilla.Item("Paciente", r).Value, Rejilla.Item("FechaRecepcion", r).Value, Rejilla.Item("VALOR", r).Value)).ToArray()
    End Function

    <Fact>
    Public Sub LoadListsEachMeasurementNameOnce()
        CrearBase({"Ana", "Glucosa", #12/14/2026#, 90}, {"Beto", "Glucosa", #12/14/2026#, 101}, {"Ana", "Presion", #12/15/2026#, 120})
        Using Forma = Abrir(#12/1/2026#, #12/31/2026#)
            Dim Lista = Buscar(Of ComboBox)(Forma, "ComboBox1")
            Assert.Equal({"Glucosa", "Presion"}, Lista.Items.Cast(Of Object)().Select(Function(i) Lista.GetItemText(i)).OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub QueryShowsTheChosenMeasurementInsideTheDates()
        CrearBase({"Beto", "Glucosa", #12/31/2026#, 101}, {"Ana", "Glucosa", #12/1/2026#, 90}, {"Ana", "Glucosa", #1/1/2027#, 91},
                  {"Ana", "Glucosa", #11/30/2026#, 89}, {"Ana", "Presion", #12/15/2026#, 120})
        Using Forma = Abrir(#12/1/2026#, #12/31/2026#)
            Dim Lista = Buscar(Of ComboBox)(Forma, "ComboBox1")
            Lista.SelectedIndex = Lista.FindStringExact("Glucosa")
            Pulsar(Forma, "Button1")
            Assert.Equal({"Ana 1/12/2026 90", "Beto 31/12/2026 101"}, Filas(Forma))
        End Using
    End Sub
End Class
