// Stand-in for the Athena document server (SOAP, namespace http://tempuri.org/AthenaSOAP/AthenaConnector) and the
// Themis service (SOAP, namespace http://tempuri.org/ThemisSOAP/ThemisConnector) that 001_SyraLiaSkenovna2 calls
// through SOAP/AthenaConnector.cs and SkenovnaCon.ThemisConnector. Not the real servers.
// Usage: AthenaServer.exe athena|themis <port> <dataFolder>   (listens on http://127.0.0.1:<port>/ only, any path)
// SOAP 1.1, document/literal wrapped: POST, SOAPAction "<namespace>/<operation>", body <op xmlns=ns>…</op>,
// answer <opResponse><opResult>…</opResult></opResponse>; errors are soap:Fault (HTTP 500) with the text as faultstring.
// The data lives in <dataFolder>/athena.xml or themis.xml (copy a sample-* folder to start); files sent are stored
// in <dataFolder>/soubory and recorded in that XML, which is written back after every change.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace AthenaServer
{
    class SoapFault : Exception
    {
        public SoapFault(string message) : base(message) { }
    }

    abstract class SoapService
    {
        public readonly XNamespace Ns;
        protected readonly string DataFolder;
        protected readonly XDocument Data;
        readonly string dataFile;

        protected SoapService(string ns, string dataFolder, string fileName)
        {
            Ns = ns;
            DataFolder = Path.GetFullPath(dataFolder);
            dataFile = Path.Combine(DataFolder, fileName);
            Data = XDocument.Load(dataFile);
        }

        /// <summary>Runs one operation; returns its opResult element, or null for an empty answer.</summary>
        public abstract XElement Call(string op, XElement input, XElement header);

        protected void Save()
        {
            Data.Save(dataFile);
        }

        protected XElement Result(string op, params object[] content)
        {
            return new XElement(Ns + op + "Result", content);
        }

        /// <summary>An element of the answer; null values are left out (the client reads them as null).</summary>
        protected XElement E(string name, object value)
        {
            if (value == null) return null;
            if (value is byte[]) value = Convert.ToBase64String((byte[])value);
            return new XElement(Ns + name, value);
        }

        protected static XElement Child(XElement parent, string name)
        {
            return parent == null ? null : parent.Elements().FirstOrDefault(e => e.Name.LocalName == name);
        }

        protected static string V(XElement parent, string name)
        {
            XElement e = Child(parent, name);
            return e == null ? null : e.Value;
        }

        protected static string A(XElement e, string name)
        {
            return e == null ? null : (string)e.Attribute(name);
        }

        protected int NextId(string elementName, string attribute)
        {
            return Data.Root.Elements(elementName).Select(e => (int?)e.Attribute(attribute) ?? 0).DefaultIfEmpty(0).Max() + 1;
        }

        /// <summary>The user named in the SimpleSoapHeader; null when no name was sent; a fault for a wrong password.</summary>
        protected XElement SignIn(XElement header)
        {
            string name = V(header, "UserName");
            if (string.IsNullOrEmpty(name)) return null;
            XElement user = Data.Root.Elements("Uzivatel").FirstOrDefault(u => A(u, "UserName") == name);
            if (user == null || A(user, "Password") != (V(header, "Password") ?? ""))
                throw new SoapFault("Chybne prihlasovaci udaje");
            return user;
        }

        /// <summary>The user's position named in the header, or the user's first position.</summary>
        protected XElement Position(XElement user, XElement header)
        {
            string[] ids = (A(user, "Pozice") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            string id = ids.Contains(V(header, "ID_Pozice")) ? V(header, "ID_Pozice") : ids.FirstOrDefault();
            return Data.Root.Elements("Pozice").FirstOrDefault(p => A(p, "ID") == id);
        }

        /// <summary>Stores a sent file under soubory/ and returns its path relative to the data folder.</summary>
        protected string StoreFile(int id, string fileName, byte[] bytes)
        {
            string name = id + "_" + Path.GetFileName((fileName ?? "soubor").Replace('\\', '/'));
            Directory.CreateDirectory(Path.Combine(DataFolder, "soubory"));
            File.WriteAllBytes(Path.Combine(DataFolder, "soubory", name), bytes);
            return "soubory/" + name;
        }
    }

    static class Program
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";

        static int Main(string[] args)
        {
            if (args.Length != 3 || (args[0] != "athena" && args[0] != "themis"))
            {
                Console.Error.WriteLine("Usage: AthenaServer.exe athena|themis <port> <dataFolder>");
                return 2;
            }
            SoapService service = args[0] == "athena" ? (SoapService)new Athena(args[2]) : new Themis(args[2]);

            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[1]) + "/");
            listener.Start();
            Console.WriteLine(args[0] + " stand-in on http://127.0.0.1:" + args[1] + "/, data in " + Path.GetFullPath(args[2]));

            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Handle(context, service);
                }
                catch (Exception ex)   // the client went away while the answer was written
                {
                    Console.Error.WriteLine(ex.Message);
                }
            }
        }

        static void Handle(HttpListenerContext context, SoapService service)
        {
            string op = "?";
            XElement body;
            try
            {
                XDocument envelope = XDocument.Load(context.Request.InputStream);
                XElement call = envelope.Root.Elements(Soap + "Body").Elements().FirstOrDefault();
                if (call == null) throw new SoapFault("Pozadavek nema telo SOAP");
                op = call.Name.LocalName;
                if (call.Name.Namespace != service.Ns) throw new SoapFault("Neznamy jmenny prostor " + call.Name.NamespaceName);
                string action = (context.Request.Headers["SOAPAction"] ?? "").Trim('"');
                if (action != service.Ns.NamespaceName + "/" + op) throw new SoapFault("SOAPAction " + action + " neodpovida operaci " + op);
                XElement header = envelope.Root.Elements(Soap + "Header").Elements().FirstOrDefault(e => e.Name.LocalName == "SimpleSoapHeader");
                body = new XElement(service.Ns + (op + "Response"), service.Call(op, call, header));
                context.Response.StatusCode = 200;
                Console.WriteLine(op + ": ok");
            }
            catch (Exception ex)
            {
                string text = ex is SoapFault ? ex.Message : ex.GetType().Name + ": " + ex.Message;
                body = new XElement(Soap + "Fault",
                                    new XElement("faultcode", "soap:Server"),
                                    new XElement("faultstring", text));
                context.Response.StatusCode = 500;
                Console.WriteLine(op + ": fault " + text);
            }
            XElement answer = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName),
                                           new XElement(Soap + "Body", body));
            byte[] bytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + answer.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }
}
