// Stand-in for the Athena document server (see Program.cs): the operations that 001's SOAP/AthenaConnector.cs calls,
// answered from <dataFolder>/athena.xml. Sign-in: the SimpleSoapHeader's UserName/Password against <Uzivatel>;
// no header (Windows sign-in, which can't happen here) gives "Anonym" from AppInfo and a fault elsewhere.
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace AthenaServer
{
    /// <summary>
    /// Picks each operation by name and answers it from the loaded XML. AppInfo and the
    /// localization texts are answered without a signed-in user, and every other operation faults
    /// without one. Barcode lookups compare case-insensitively against Pisemnost and Priloha
    /// elements. The document-creating operations all go through NewDocument, which does several
    /// things in turn. It checks the caller's position where the písemnost lists positions, and
    /// checks the scanning state when a mode is given. It then stores the file, adds a
    /// not-yet-stored Priloha and a Dokument record, and saves the XML. It answers with a one-row
    /// DataSet schema and diffgram.
    /// </summary>
    class Athena : SoapService
    {
        public Athena(string dataFolder) : base("http://tempuri.org/AthenaSOAP/AthenaConnector", dataFolder, "athena.xml") { }

        public override XElement Call(string op, XElement call, XElement header)
        {
            XElement user = SignIn(header);
            XElement input = Child(call, "Input");
            if (op == "AppInfo")
            {
                XElement pozice = user == null ? null : Position(user, header);
                return Result(op, E("ID_User", A(user, "ID") ?? "0"), E("DisplayName_User", A(user, "DisplayName") ?? "Anonym"),
                              E("ID_Pozice", A(pozice, "ID") ?? "0"), E("DisplayName_Pozice", A(pozice, "DisplayName")),
                              Data.Root.Element("Nastaveni").Attributes().Select(a => E(a.Name.LocalName, a.Value)));
            }
            if (op == "LC_LocalizationText_All")
            {
                return Result(op, E("LocalizationText_Col",
                    Child(Child(call, "InputOutput"), "LocalizationText_Col").Elements().Select(t => new XElement(Ns + "TLocalizationText",
                        E("Key", V(t, "Key")),
                        E("Value", A(Data.Root.Elements("Lokalizace").FirstOrDefault(l => A(l, "Key") == V(t, "Key")), "Value") ?? "")))));
            }
            if (user == null) throw new SoapFault("Chybne prihlasovaci udaje");

            switch (op)
            {
                case "AA_Pozice_All_UserPrava":
                    return Result(op, E("Pozice_Col", Data.Root.Elements("Pozice")
                        .Where(p => (A(user, "Pozice") ?? "").Split(' ').Contains(A(p, "ID")) && (A(p, "Prava") ?? "").Split(' ').Contains(V(input, "Key_Prava")))
                        .Select(p => new XElement(Ns + "AA_Pozice_All_UserPrava_Item", E("ID", A(p, "ID")), E("DisplayName", A(p, "DisplayName"))))));
                case "AA_BarCode_All_Key":
                    XElement known = ByBarCode(V(input, "Key"));
                    if (known == null) return null;   // the client reads an empty answer as "unknown barcode"
                    return Result(op, E("ID", A(known, "ID_BarCode")),
                                  E("DisplayName", known.Name == "Pisemnost" ? A(known, "EC") : A(known, "Typ")),
                                  E("ID_BarCodeTyp", known.Name.LocalName));
                case "AA_Priloha_All_BarCode":
                    XElement priloha = Data.Root.Elements("Priloha").FirstOrDefault(p => A(p, "ID_BarCode") == V(input, "ID_BarCode"));
                    if (priloha == null) throw new SoapFault("Priloha se zadanym barkodem neexistuje");
                    XElement parent = PisemnostOf(priloha);
                    return Result(op, E("ID_PrilohaStav", A(priloha, "Stav")), E("PrilohaTyp_DisplayName", A(priloha, "Typ")),
                                  E("ID_PrilohaTypJednotka_PrilohaTyp", A(priloha, "Jednotka")),
                                  E("EC_Pisemnost", A(parent, "EC")), E("Key_Barcode_Pisemnost", A(parent, "BarCode")));
                case "AA_DokumentVerzeOchrannyPrvekTyp_All":
                    return Result(op, E("DokumentVerzeOchrannyPrvekTyp_Col", Data.Root.Elements("OchrannyPrvekTyp").Select(t =>
                        new XElement(Ns + "AA_DokumentVerzeOchrannyPrvekTyp_All_Output_Item",
                                     E("ID", A(t, "ID")), E("DisplayName", A(t, "DisplayName")), E("JePopis", A(t, "JePopis") == "true")))));
                case "DM_Soubor_ConvertToPDFA":
                    return Result(op, E("Bytes", PdfA.Convert(Convert.FromBase64String(V(input, "Bytes") ?? ""), V(input, "DisplayName"))));

                case "Dokument_New_PisemnostSkenovana_BarCode":
                    return NewDocument(op, user, header, PisemnostByBarCode(V(call, "Key_BarCode")), null, "KDoskenovani", input);
                case "Dokument_New_PisemnostSkenovana":
                    return NewDocument(op, user, header, PisemnostByEC(V(call, "EC_Pisemnost")), null, V(call, "ZpusobSkenovani") ?? "", input);
                case "Dokument_New_PrevodDoElektronickeFormy_Pisemnost_BarCode":
                    return NewDocument(op, user, header, PisemnostByBarCode(V(call, "Key_BarCode")), null, null, input);
                case "Dokument_New_PrevodDoElektronickeFormy_Pisemnost":
                    return NewDocument(op, user, header, PisemnostByEC(V(call, "EC_Pisemnost")), null, null, input);
                case "Dokument_New_PrilohaSkenovana_BarCode":
                case "Dokument_New_PrevodDoElektronickeFormy_Priloha_BarCode":
                    XElement byCode = PrilohaByBarCode(V(call, "Key_BarCode"));
                    return NewDocument(op, user, header, PisemnostOf(byCode), byCode, null, input);
                case "Dokument_New_PrilohaSkenovana":
                case "Dokument_New_PrevodDoElektronickeFormy_Priloha":
                    XElement pisemnost = PisemnostByEC(V(call, "EC_Pisemnost"));
                    return NewDocument(op, user, header, pisemnost, PrilohaOf(pisemnost, V(call, "Key_BarCode")), null, input);
                default:
                    throw new SoapFault("Operace " + op + " neni podporovana");
            }
        }

        XElement ByBarCode(string key)
        {
            if (string.IsNullOrEmpty(key)) return null;
            return Data.Root.Elements().FirstOrDefault(e => (e.Name == "Pisemnost" || e.Name == "Priloha")
                                                            && string.Equals(A(e, "BarCode"), key, StringComparison.OrdinalIgnoreCase));
        }

        XElement PisemnostOf(XElement priloha)
        {
            return Data.Root.Elements("Pisemnost").First(p => A(p, "ID") == A(priloha, "Pisemnost"));
        }

        XElement PisemnostByBarCode(string key)
        {
            XElement e = ByBarCode(key);
            if (e == null) throw new SoapFault("Barkod neexistuje");
            if (e.Name != "Pisemnost") throw new SoapFault("Pisemnost se zadanym barkodem neexistuje");
            return e;
        }

        XElement PisemnostByEC(string ec)
        {
            XElement e = Data.Root.Elements("Pisemnost").FirstOrDefault(p => A(p, "EC") == ec);
            if (e == null) throw new SoapFault("Pisemnost se zadanym evidencnim cislem neexistuje");
            return e;
        }

        XElement PrilohaByBarCode(string key)
        {
            XElement e = ByBarCode(key);
            if (e == null || e.Name != "Priloha" || A(e, "Stav") == "Smazana") throw new SoapFault("Priloha se zadanym barkodem neexistuje");
            return e;
        }

        /// <summary>The attachment of the písemnost with this barcode; a new one (not yet added to the data) for an unknown barcode.</summary>
        XElement PrilohaOf(XElement pisemnost, string key)
        {
            if (string.IsNullOrEmpty(key)) throw new SoapFault("Priloha se zadanym barkodem neexistuje");
            XElement e = ByBarCode(key);
            if (e == null)
                return new XElement("Priloha", new XAttribute("ID_BarCode", Data.Root.Elements().Max(x => (int?)x.Attribute("ID_BarCode") ?? 0) + 1),
                                    new XAttribute("BarCode", key.ToUpperInvariant()), new XAttribute("Pisemnost", A(pisemnost, "ID")),
                                    new XAttribute("Typ", "Příloha"), new XAttribute("Jednotka", "ks"), new XAttribute("Stav", "Aktivni"));
            if (e.Name != "Priloha" || A(e, "Pisemnost") != A(pisemnost, "ID") || A(e, "Stav") == "Smazana")
                throw new SoapFault("Priloha se zadanym barkodem neexistuje");
            return e;
        }

        /// <summary>
        /// Stores the sent file and its metadata as a new document of the písemnost (or of its attachment). zpusob is the
        /// scanning mode for a scan onto the písemnost itself (KDoskenovani, KPreskenovani, Skenovana): it must match the
        /// písemnost's StavSkenovani, which is Skenovana afterwards; null for attachments and conversions.
        /// </summary>
        XElement NewDocument(string op, XElement user, XElement header, XElement pisemnost, XElement priloha, string zpusob, XElement input)
        {
            XElement pozice = Position(user, header);
            string allowed = A(pisemnost, "Pozice");
            if (allowed != null && !allowed.Split(' ').Contains(A(pozice, "ID")))
                throw new SoapFault(priloha == null ? "Nemate pravo pridat dokument k pisemnosti" : "Nemate pravo pridat prilohu k pisemnosti");
            if (zpusob != null && zpusob != (A(pisemnost, "StavSkenovani") ?? "KDoskenovani"))
                throw new SoapFault(zpusob == "KPreskenovani" ? "Pisemnost neni mozne preskenovat"
                                    : zpusob == "Skenovana" ? "Pisemnost neni mozne priskenovat" : "Pisemnost neni mozne doskenovat");
            XElement[] prvky = (Child(input, "OchrannePrvky_DokumentVerze")?.Elements() ?? Enumerable.Empty<XElement>()).Select(p =>
            {
                string typ = V(p, "ID_DokumentVerzeOchrannyPrvekTyp");
                if (!Data.Root.Elements("OchrannyPrvekTyp").Any(t => A(t, "ID") == typ)) throw new SoapFault("Ochranny prvek " + typ + " neexistuje");
                return new XElement("OchrannyPrvek", new XAttribute("Typ", typ), new XAttribute("Popis", V(p, "Popis") ?? ""));
            }).ToArray();
            byte[] bytes = Convert.FromBase64String(V(input, "ObsahBase64") ?? "");

            int id = NextId("Dokument", "ID");
            string displayName = V(input, "DisplayName");
            string file = StoreFile(id, displayName, bytes);
            if (priloha != null && priloha.Parent == null) Data.Root.Add(priloha);
            if (zpusob != null) pisemnost.SetAttributeValue("StavSkenovani", "Skenovana");
            Data.Root.Add(new XElement("Dokument",
                new XAttribute("ID", id), new XAttribute("Operace", op), new XAttribute("Pisemnost", A(pisemnost, "ID")),
                priloha == null ? null : new XAttribute("Priloha", A(priloha, "BarCode")),
                zpusob == null ? null : new XAttribute("ZpusobSkenovani", zpusob),
                new XAttribute("DisplayName", displayName ?? ""), new XAttribute("PathFileName", V(input, "PathFileName") ?? ""),
                new XAttribute("ID_DokumentPuvod", V(input, "ID_DokumentPuvod") ?? ""), new XAttribute("Obsah", V(input, "Obsah") ?? ""),
                new XAttribute("PocetListu", V(input, "PocetListu_DokumentVerze") ?? "0"), new XAttribute("Soubor", file),
                new XAttribute("Velikost", bytes.Length), new XAttribute("ID_User", A(user, "ID")), new XAttribute("ID_Pozice", A(pozice, "ID") ?? ""),
                new XAttribute("Cas", DateTime.Now.ToString("s")), prvky));
            Save();

            // The answer is a DataSet (the client ignores its content): one row naming the new document.
            DataSet ds = new DataSet("Dokument_New");
            DataTable table = ds.Tables.Add("Dokument");
            table.Columns.Add("ID_Dokument", typeof(int));
            table.Columns.Add("ID_Pisemnost", typeof(string));
            table.Columns.Add("DisplayName", typeof(string));
            table.Rows.Add(id, A(pisemnost, "ID"), displayName);
            ds.AcceptChanges();
            StringWriter schema = new StringWriter(), diffgram = new StringWriter();
            ds.WriteXmlSchema(schema);
            ds.WriteXml(diffgram, XmlWriteMode.DiffGram);
            return Result(op, XElement.Parse(schema.ToString()), XElement.Parse(diffgram.ToString()));
        }
    }
}
