using System;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;

// Test data that the libraries read and have no writer for, put in through the program's own
// connection setting (BD.ABD). Values go as @p0, @p1, ... parameters.
static class Datos
{
    public static object Ejecutar(string sql, params object[] valores)
    {
        using (SqlConnection cn = new BD.ABD().Abrir())
        using (var cmd = new SqlCommand(sql, cn))
        {
            for (int i = 0; i < valores.Length; i++)
                cmd.Parameters.AddWithValue("@p" + i, valores[i] ?? DBNull.Value);
            return cmd.ExecuteScalar();
        }
    }
}

// The libraries show their errors in a message box. One left open for five seconds is closed, so
// that its test fails instead of hanging the run. Each test class makes one for its tests (the timer
// ticks in the message loop of a box shown on the test's thread).
sealed class Dialogos : IDisposable
{
    readonly Timer reloj = new Timer { Interval = 5000 };

    public Dialogos()
    {
        reloj.Tick += (s, e) =>
        {
            foreach (Form d in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
            {
                Console.WriteLine("Dialog left unanswered, closed: " + d.Text);
                d.DialogResult = DialogResult.Cancel;
            }
        };
        reloj.Start();
    }

    public void Dispose() => reloj.Dispose();
}
