/*
 * Each test writes stays into a new SQLite database under a fresh temporary current directory. It
 * then shows the Proba form, types a month into TBMese and clicks Button1. Finally it checks the
 * day total in TBDias and the table bound to DataGridView1.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using Xunit;

public class ProbaTests
{
    // Makes Pruebavisu.accdb from src/Pruebavisu.sql in a new folder, made the current directory,
    // with stays of LaTablaDeLosOperaciones given as DateIn, DateOut pairs (yyyyMMdd).
    private static void CrearBase(params string[] Fechas)
    {
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName);
        using (var Conexion = new SqliteConnection("Data Source=Pruebavisu.accdb"))
        {
            Conexion.Open();
            using (var Esquema = new SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pruebavisu.sql")), Conexion))
                Esquema.ExecuteNonQuery();
            // Dates are read in pairs, so an odd count throws IndexOutOfRangeException at Fechas[i
            // + 1].
            for (int i = 0; i < Fechas.Length; i += 2)
                using (var Insertar = new SqliteCommand("INSERT INTO LaTablaDeLosOperaciones (DateIn, DateOut) VALUES (?, ?)", Conexion))
                {
                    Insertar.Parameters.Add(new SqliteParameter { Value = Fechas[i] });
                    Insertar.Parameters.Add(new SqliteParameter { Value = Fechas[i + 1] });
                    Insertar.ExecuteNonQuery();
                }
        }
    }

    private static T Buscar<T>(Form Forma, string Nombre) where T : Control
    {
        // Find searches nested containers too, and [0] throws if no control has that name.
        return (T)Forma.Controls.Find(Nombre, true)[0];
    }

    // Opens Proba over the database, types the month and clicks Button1.
    private static Form Contar(string Mes)
    {
        var Forma = new Pacientes.Proba();
        // Show raises the form's Load event before the month is typed.
        Forma.Show();
        Buscar<TextBox>(Forma, "TBMese").Text = Mes;
        Buscar<Button>(Forma, "Button1").PerformClick();
        return Forma;
    }

    [Fact]
    public void CountsTheDaysOfEachStayInTheMonth()
    {
        // In February 2024 the stays add up as 7 (3rd to 10th), 5 (up to the 5th), 10 (20th to
        // 29th inclusive) and 29 (the whole month), for 51. The June stay is left out, so the grid
        // has 4 rows.
        CrearBase("20240203", "20240210", "20240125", "20240205", "20240220", "20240305", "20240115", "20240320", "20240601", "20240610");
        using (var Forma = Contar("2"))
        {
            Assert.Equal("51", Buscar<TextBox>(Forma, "TBDias").Text);
            Assert.Equal(4, ((DataTable)Buscar<DataGridView>(Forma, "DataGridView1").DataSource).Rows.Count);
        }
    }

    [Theory]
    [InlineData("2023", "28")]
    [InlineData("2024", "29")]
    [InlineData("2000", "29")]
    [InlineData("1900", "28")]
    public void FebruaryLengthFollowsTheEntryYear(string Ano, string Dias)
    {
        // 1900 is not a leap year although it divides by 4, and 2000 is one because it divides by
        // 400.
        CrearBase(Ano + "0201", Ano + "0301");
        using (var Forma = Contar("2"))
            Assert.Equal(Dias, Buscar<TextBox>(Forma, "TBDias").Text);
    }

    // A December entry, and a stay over whole months, both across the turn of the year.
    [Theory]
    [InlineData("1", "36")]
    [InlineData("12", "43")]
    public void CountsStaysAcrossTheTurnOfTheYear(string Mes, string Dias)
    {
        // January gives 5 (up to the 5th) plus 31, which is 36. December gives 12 (20th to 31st)
        // plus 31, which is 43.
        CrearBase("20231220", "20240105", "20231101", "20240310");
        using (var Forma = Contar(Mes))
            Assert.Equal(Dias, Buscar<TextBox>(Forma, "TBDias").Text);
    }

    [Theory]
    [InlineData("")]
    [InlineData("feb")]
    public void AnEmptyOrNonNumericMonthChangesNothing(string Mes)
    {
        CrearBase("20240203", "20240210");
        using (var Forma = Contar(Mes))
        {
            Assert.Equal("", Buscar<TextBox>(Forma, "TBDias").Text);
            Assert.Null(Buscar<DataGridView>(Forma, "DataGridView1").DataSource);
        }
    }
}
