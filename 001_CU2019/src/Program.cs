/*
 * Reads the program's settings into static fields once, when the class is first used; the forms
 * read these fields and the tests overwrite them. Main then runs the model window as the main
 * form.
 */
using System;
using System.Configuration;
using System.IO;
using System.Windows.Forms;

namespace CU2019
{
    static class Program
    {
        // The settings of App.config: the database, the model shown and the templates folder.
        internal static string StringaConnessione = ConfigurationManager.ConnectionStrings["CU2019"]?.ConnectionString;
        /// <summary>
        /// A missing ID gives 0, because Convert.ToInt64 turns a null string into 0. A value that
        /// is not a number throws when the class is first used.
        /// </summary>
        internal static long IDModello = Convert.ToInt64(ConfigurationManager.AppSettings["ID"]);
        internal static string CodiceAz = ConfigurationManager.AppSettings["CodiceAz"];
        /// <summary>
        /// When the setting is absent, the folder is "Modelli" under the program's folder.
        /// </summary>
        internal static string CartellaModelli = Path.Combine(Application.StartupPath, ConfigurationManager.AppSettings["CartellaModelli"] ?? "Modelli");

        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new frmModello());
        }
    }
}
