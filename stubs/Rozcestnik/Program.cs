// Stand-in for the "rozcestník" upload web application opened by 006_GaldeTor (GaldeTor.cs, wb_DocumentCompleted).
// Usage: Rozcestnik.exe <port> <dataFolder>   (listens on http://127.0.0.1:<port>/ only)
// GET /?app=A&typ=T&parametry=P, P = "ID_Pozice=n[;ID_SlozkaNad=m]":
//   typ doskenovani|nahrani -> upload page (UploadPage holds the URL the file is posted to)
//   typ vlastnosti          -> VLASTNOSTI page of position n (ID_Pozice and the properties stored with it)
//   typ dokument            -> DOKUMENT page with the newest file stored in position n (name + base64)
//   anything else           -> CHYBA page
// POST /upload?app=..: the file GaldeTor posts is stored in <dataFolder>/<app>/<ID_Pozice>/<file name>
// (a new position unless P names one); the other parameters of P go to <dataFolder>/<app>/<ID_Pozice>.txt.
// The answer is the position's VLASTNOSTI page for doskenovani, the KONEC page otherwise.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace Rozcestnik
{
    class Program
    {
        static string dataFolder;

        static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("Usage: Rozcestnik.exe <port> <dataFolder>");
                return 2;
            }
            dataFolder = Path.GetFullPath(args[1]);
            Directory.CreateDirectory(dataFolder);

            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
            listener.Start();
            Console.WriteLine("Rozcestnik stand-in on http://127.0.0.1:" + args[0] + "/, data in " + dataFolder);

            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                Console.WriteLine(context.Request.HttpMethod + " " + context.Request.RawUrl);
                string page;
                try
                {
                    page = Handle(context.Request);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex.Message);
                    page = Page("CHYBA", "<p>" + WebUtility.HtmlEncode(ex.Message) + "</p>");
                }
                byte[] bytes = Encoding.UTF8.GetBytes(page);
                context.Response.ContentType = "text/html; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        static string Handle(HttpListenerRequest request)
        {
            Dictionary<string, string> query = Split(request.Url.Query.TrimStart('?'), '&');
            string app = Get(query, "app");
            string typ = Get(query, "typ").ToLowerInvariant();
            Dictionary<string, string> parametry = Split(Get(query, "parametry"), ';');
            if (app == "")
                return Page("CHYBA", "<p>Chybí název aplikace.</p>");

            if (request.HttpMethod == "POST" && request.Url.AbsolutePath == "/upload")
            {
                string position = Store(app, parametry, request);
                return typ == "doskenovani" ? Properties(app, position) : Page("KONEC", "<p>Soubor byl uložen.</p>");
            }

            switch (typ)
            {
                case "doskenovani":
                case "nahrani":
                    if (parametry.ContainsKey("ID_Pozice"))
                        PositionFolder(app, parametry["ID_Pozice"]);
                    string upload = request.Url.GetLeftPart(UriPartial.Authority) + "/upload" + request.Url.Query;
                    return Page(upload, "<p>Odesílání souboru…</p>");
                case "vlastnosti":
                    return Properties(app, Get(parametry, "ID_Pozice"));
                case "dokument":
                    FileInfo file = new DirectoryInfo(PositionFolder(app, Get(parametry, "ID_Pozice"))).GetFiles()
                        .OrderByDescending(f => f.LastWriteTimeUtc).FirstOrDefault();
                    if (file == null)
                        return Page("CHYBA", "<p>Pozice neobsahuje žádný dokument.</p>");
                    return Page("DOKUMENT",
                        Input("JmenoSouboru_DokumentVerze", file.Name) +
                        Input("Base64_DokumentVerze", Convert.ToBase64String(File.ReadAllBytes(file.FullName))));
                default:
                    return Page("CHYBA", "<p>Neznámý typ požadavku: " + WebUtility.HtmlEncode(typ) + "</p>");
            }
        }

        // The body GaldeTor posts: a Content-Disposition line with filename="...", headers, a blank line, the base64 data.
        static string Store(string app, Dictionary<string, string> parametry, HttpListenerRequest request)
        {
            string body;
            using (StreamReader reader = new StreamReader(request.InputStream, Encoding.Default))
                body = reader.ReadToEnd();
            string[] lines = body.Replace("\r\n", "\n").Split('\n');
            int i = Array.FindIndex(lines, l => l.StartsWith("Content-Disposition:", StringComparison.OrdinalIgnoreCase));
            Match name = i < 0 ? Match.Empty : Regex.Match(lines[i], "filename=\"([^\"]*)\"");
            string fileName = name.Success ? name.Groups[1].Value.Split('\\', '/').Last() : "";
            if (fileName == "")
                throw new InvalidDataException("Požadavek neobsahuje soubor.");
            while (i < lines.Length && lines[i] != "")
                i++;
            byte[] data = Convert.FromBase64String(i + 1 < lines.Length ? lines[i + 1] : "");

            string position;
            if (parametry.ContainsKey("ID_Pozice"))
                position = parametry["ID_Pozice"];
            else
            {
                string appFolder = Path.Combine(dataFolder, app);
                Directory.CreateDirectory(appFolder);
                int last = Directory.GetDirectories(appFolder).Select(d => int.TryParse(Path.GetFileName(d), out int n) ? n : 0)
                    .DefaultIfEmpty(0).Max();
                position = (last + 1).ToString();
                Directory.CreateDirectory(Path.Combine(appFolder, position));
                File.WriteAllLines(Path.Combine(appFolder, position + ".txt"),
                    parametry.Select(p => p.Key + "=" + p.Value));
            }
            File.WriteAllBytes(Path.Combine(PositionFolder(app, position), fileName), data);
            Console.WriteLine("stored " + fileName + " (" + data.Length + " B) in " + app + "/" + position);
            return position;
        }

        static string Properties(string app, string position)
        {
            PositionFolder(app, position);
            StringBuilder inputs = new StringBuilder(Input("ID_Pozice", position));
            string properties = Path.Combine(dataFolder, app, position + ".txt");
            if (File.Exists(properties))
                foreach (string line in File.ReadAllLines(properties))
                    if (line.Contains("="))
                        inputs.Append(Input(line.Substring(0, line.IndexOf('=')), line.Substring(line.IndexOf('=') + 1)));
            return Page("VLASTNOSTI", inputs.ToString());
        }

        static string PositionFolder(string app, string position)
        {
            string folder = Path.Combine(dataFolder, app, position);
            if (position == "" || position.IndexOfAny(new[] { '/', '\\', '.' }) >= 0 || !Directory.Exists(folder))
                throw new InvalidDataException("Pozice " + position + " neexistuje.");
            return folder;
        }

        static Dictionary<string, string> Split(string text, char separator)
        {
            Dictionary<string, string> result = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string pair in text.Split(separator))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0)
                    result[Uri.UnescapeDataString(pair.Substring(0, eq))] = Uri.UnescapeDataString(pair.Substring(eq + 1));
            }
            return result;
        }

        static string Get(Dictionary<string, string> values, string key)
        {
            return values.ContainsKey(key) ? values[key] : "";
        }

        static string Input(string id, string value)
        {
            return "<input type=\"hidden\" id=\"" + WebUtility.HtmlEncode(id) + "\" value=\"" + WebUtility.HtmlEncode(value) + "\">";
        }

        static string Page(string uploadPage, string content)
        {
            return "<!DOCTYPE html><html><head><meta charset=\"utf-8\"><title>Rozcestník</title></head><body>" +
                "<div id=\"PageHeight\" hidden>300</div><div id=\"PageWidth\" hidden>400</div>" +
                "<div id=\"UploadPage\" hidden>" + WebUtility.HtmlEncode(uploadPage) + "</div>" + content + "</body></html>";
        }
    }
}
