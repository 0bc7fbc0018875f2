// Stand-in for the Themis service (see Program.cs): the operations that 001's SkenovnaCon.ThemisConnector calls,
// answered from <dataFolder>/themis.xml, and TH_Dokument_New, which stores one uploaded part of a document in a
// contract's folder (ID_SlozkaNad). Sign-in: a SimpleSoapHeader, when sent, is checked against <Uzivatel>; without
// one (the client sends Windows credentials, which can't be had here) the <Uzivatel Vychozi="true"> is the caller.
using System;
using System.Linq;
using System.Xml.Linq;

namespace AthenaServer
{
    class Themis : SoapService
    {
        static readonly string[] SmlouvaFields = { "ID_SlozkaNad", "DisplayNameKlient", "ICOKlient", "CisloDokumentu", "CisloDodatku", "CisloDodatkuDatumSeznamu", "DisplayNameDokument" };

        public Themis(string dataFolder) : base("http://tempuri.org/ThemisSOAP/ThemisConnector", dataFolder, "themis.xml") { }

        public override XElement Call(string op, XElement call, XElement header)
        {
            XElement user = SignIn(header) ?? Data.Root.Elements("Uzivatel").FirstOrDefault(u => A(u, "Vychozi") == "true");
            if (user == null) throw new SoapFault("Chybne prihlasovaci udaje");
            XElement pozice = Position(user, header);
            XElement input = Child(call, "Input");
            switch (op)
            {
                case "AppInfo":
                    return Result(op, E("ID_User", A(user, "ID")), E("DisplayName_User", A(user, "DisplayName")),
                                  E("ID_Pozice", A(pozice, "ID") ?? "0"), E("DisplayName_Pozice", A(pozice, "DisplayName")));
                case "TH_ThemisZpusobSkenovani_All":
                    return Result(op, E("ThemisZpusobSkenovani_Col", Data.Root.Elements("ZpusobSkenovani").Select(z =>
                        new XElement(Ns + "TH_ThemisZpusobSkenovani_View", E("ID", A(z, "ID")), E("DisplayName", A(z, "DisplayName")),
                                     E("JeVychozi", A(z, "JeVychozi") == "true")))));
                case "TH_ThemisSmlouva_FilterSkenovani":
                    // Contracts of the position whose client name and IČO contain the filters, and whose scanned state
                    // (Skenovano="true" in the data, or parts stored here) fits the mode's Skenovano (ano/ne; none: all).
                    XElement zpusob = Data.Root.Elements("ZpusobSkenovani").FirstOrDefault(z => A(z, "ID") == V(input, "ID_ThemisZpusobSkenovani"));
                    if (zpusob == null) throw new SoapFault("Zpusob skenovani neexistuje");
                    string name = V(input, "DisplayName_ThemisKlient") ?? "", ico = V(input, "ICO_ThemisKlient") ?? "";
                    return Result(op, E("ThemisSmlouvaSkenovani_Col", Data.Root.Elements("Smlouva")
                        .Where(s => A(s, "ID_Pozice") == V(input, "ID_PoziceThemis")
                                    && (A(s, "DisplayNameKlient") ?? "").IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0
                                    && (A(s, "ICOKlient") ?? "").Contains(ico)
                                    && (A(zpusob, "Skenovano") == null || A(zpusob, "Skenovano") == (Scanned(s) ? "ano" : "ne")))
                        .Select(s => new XElement(Ns + "TH_ThemisSmlouvaSkenovani_View", SmlouvaFields.Select(f => E(f, A(s, f)))))));
                case "TH_Dokument_New":
                    XElement smlouva = Data.Root.Elements("Smlouva").FirstOrDefault(s => A(s, "ID_SlozkaNad") == V(input, "ID_SlozkaNad"));
                    if (smlouva == null) throw new SoapFault("Slozka " + V(input, "ID_SlozkaNad") + " neexistuje");
                    if (A(smlouva, "ID_Pozice") != A(pozice, "ID")) throw new SoapFault("Nemate pravo ukladat do slozky " + A(smlouva, "ID_SlozkaNad"));
                    byte[] bytes = Convert.FromBase64String(V(input, "Data") ?? "");
                    int id = NextId("Dokument", "ID");
                    string file = StoreFile(id, V(input, "FileName"), bytes);
                    Data.Root.Add(new XElement("Dokument", new XAttribute("ID", id), new XAttribute("ID_SlozkaNad", A(smlouva, "ID_SlozkaNad")),
                                               new XAttribute("FileName", V(input, "FileName") ?? ""), new XAttribute("Soubor", file),
                                               new XAttribute("Velikost", bytes.Length), new XAttribute("ID_User", A(user, "ID")),
                                               new XAttribute("Cas", DateTime.Now.ToString("s"))));
                    Save();
                    return Result(op, E("ID_Dokument", id));
                default:
                    throw new SoapFault("Operace " + op + " neni podporovana");
            }
        }

        bool Scanned(XElement smlouva)
        {
            return A(smlouva, "Skenovano") == "true" || Data.Root.Elements("Dokument").Any(d => A(d, "ID_SlozkaNad") == A(smlouva, "ID_SlozkaNad"));
        }
    }
}
