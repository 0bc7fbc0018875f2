using System;

namespace GaldeTorExample
{
    // GaldeTorExample.exe <rozcestnik url> <file>: uploads the file, then fetches it back from the position it got.
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            GaldeTor.ConnectParameters cp = new GaldeTor.ConnectParameters { Rozcestnik = args[0], Aplikace = "SyraLia", Typ = "doskenovani", Soubor = args[1] };
            string vlastnosti = new GaldeTor.GaldeTor().ConnectToServer(cp);
            Console.WriteLine("uploaded: " + vlastnosti);

            cp.Typ = "dokument";
            cp.Parametry = vlastnosti.Split(';')[0];
            Console.WriteLine("downloaded: " + new GaldeTor.GaldeTor().ConnectToServer(cp));
        }
    }
}
