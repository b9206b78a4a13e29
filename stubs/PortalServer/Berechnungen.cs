// Stand-in for the state fertiliser portal's calculations: plain arithmetic on the request and
// the starter's reference lists, each answer with a one-page PDF report of its figures. The
// portal's rule sets are not rebuilt; the factors below are the stand-in's own.
namespace PortalServer
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Text;
    using Newtonsoft.Json.Linq;

    internal static class Berechnungen
    {
        /// <summary>
        /// N upper limit = the crop's bedarfswert less soil Nmin (the three layers, or referenzwert
        /// when none is given); recommendation = upper limit less the effective N of the
        /// fertilisers (menge × eigenanalyse × mindestwirksamkeit %).
        /// </summary>
        internal static JObject N(JObject r, PortalStandIn portal, List<JObject> fehler)
        {
            var kultur = Kultur(r, portal, fehler);
            Datum(r, fehler);
            var bedarf = Zahl(kultur, "bedarfswert");
            if (kultur != null && bedarf == null)
                Fehler(fehler, "kulturCode", "Für die Kultur ist kein N-Bedarfswert hinterlegt.");
            if (fehler.Count > 0) return null;

            var schichten = new[] { "n0030", "n3060", "n6090" }.Select(s => Zahl(r, s)).Where(n => n != null).ToList();
            var nmin = schichten.Count > 0 ? schichten.Sum().Value : Zahl(r, "referenzwert") ?? 0;
            var duengerN = Liste(r, "duenger").Sum(d => (Zahl(d, "menge") ?? 0) * (Zahl(d, "eigenanalyse") ?? 0) * (Zahl(d, "mindestwirksamkeit") ?? 100) / 100);
            var obergrenze = Math.Max(0, (int)Math.Round(bedarf.Value - nmin));
            var empfehlung = Math.Max(0, (int)Math.Round(obergrenze - duengerN));
            return new JObject
            {
                ["nObergrenze"] = obergrenze,
                ["nEmpfehlung"] = empfehlung,
                ["pdfData"] = Pdf("N-Bedarf " + (string)r["schlagname"], "Kultur " + (string)r["kulturCode"],
                    "Nmin " + nmin, "N aus Düngern " + duengerN, "N-Obergrenze " + obergrenze, "N-Empfehlung " + empfehlung)
            };
        }

        /// <summary>
        /// Removal = yield × content per dt (eigenanalyseWert…, else the crop's p2o5/k2o/mgo);
        /// requirement = removal × the factor of the content class (A 1.5, B 1.25, C 1, D 0.5, E 0;
        /// none given counts as C).
        /// </summary>
        internal static JObject Gns(JObject r, PortalStandIn portal, List<JObject> fehler)
        {
            var kultur = Kultur(r, portal, fehler);
            var ertrag = Zahl(r, "ertragsdurchschnitt") ?? 0;
            if (ertrag <= 0)
                Fehler(fehler, "ertragsdurchschnitt", "Der Ertrag muss größer als 0 sein.");
            var antwort = new JObject();
            var zeilen = new List<string> { "Kultur " + (string)r["kulturCode"], "Ertrag " + ertrag };
            foreach (var n in new[] { new[] { "P", "p", "p2o5" }, new[] { "K", "k", "k2o" }, new[] { "Mg", "mg", "mgo" } })
            {
                var gehalt = Zahl(r, "eigenanalyseWert" + n[0]);
                var abfuhr = Math.Round(ertrag * (gehalt > 0 ? gehalt.Value : Zahl(kultur, n[2]) ?? 0), 1);
                var klasse = (string)r[n[1] + "Gehaltsklasse"] ?? "C";
                var faktor = Array.IndexOf(new[] { "A", "B", "C", "D", "E" }, klasse);
                if (faktor < 0)
                    Fehler(fehler, n[1] + "Gehaltsklasse", "Unbekannte Gehaltsklasse " + klasse + ".");
                else
                {
                    var bedarf = (int)Math.Round(abfuhr * new[] { 1.5, 1.25, 1, 0.5, 0 }[faktor]);
                    antwort["abfuhr" + n[0]] = abfuhr;
                    antwort["duengebedarf" + n[0]] = bedarf;
                    zeilen.Add(n[0] + ": Klasse " + klasse + ", Abfuhr " + abfuhr + ", Bedarf " + bedarf);
                }
            }
            if (fehler.Count > 0) return null;
            antwort["pdfData"] = Pdf(new[] { "Grundnährstoffbedarf " + (string)r["schlagname"] }.Concat(zeilen).ToArray());
            return antwort;
        }

        /// <summary>
        /// Farm-gate balance: inflows (fertiliser and feed bought, legume fixation, deposition)
        /// less outflows (fertiliser and feed sold), each movement menge × its stated contents;
        /// per hectare over the crop areas. The multi-year averages take this year with the
        /// previous two (N) or five (P) years of the request.
        /// </summary>
        internal static JObject Bilanz(JObject r, List<JObject> fehler)
        {
            var config = r["bilanzConfig"] as JObject;
            if ((Zahl(config, "bilanzjahr") ?? 0) <= 0)
                Fehler(fehler, "bilanzConfig.bilanzjahr", "Das Bilanzjahr fehlt.");
            if (fehler.Count > 0) return null;

            var flaeche = new[] { "pflanzenbau", "pflanzenbauGrobfutter", "sonderkulturen" }.SelectMany(l => Liste(r, l)).Sum(k => Zahl(k, "flaeche") ?? 0);
            var legum = r["nLieferung"] as JObject;
            var fixierung = new[] { "flaecheLegumLt5", "flaecheLegum5To10", "flaecheLegum10To20", "flaecheLegumGt20" }
                .Select((f, i) => (Zahl(legum, f) ?? 0) * new[] { 10, 30, 60, 100 }[i]).Sum();
            var zeilen = new List<double[]>
            {
                Naehrstoffe(r, "mineralduengerAufnahme", "mengeAufgenommen", "duengerContainer"),
                Naehrstoffe(r, "orgduengerAufnahme", "mengeAufgenommen", "duengerContainer"),
                Naehrstoffe(r, "futtermittelzukaufe", "menge", "futtermittel"),
                new[] { fixierung, 0, 0 },
                new[] { (Zahl(config, "stickstoffDeposition") ?? 0) * flaeche, 0, 0 },
                Naehrstoffe(r, "mineralduengerAbgabe", "menge", "duengerContainer"),
                Naehrstoffe(r, "orgduengerAbgabe", "menge", "duengerContainer"),
                Naehrstoffe(r, "futtermittelverkaufe", "menge", "futtermittel"),
            };
            var typen = new[] { "NSV_ZU_MINERALDUENGER", "NSV_ZU_ORGDUENGER", "NSV_ZU_FUTTERMITTEL", "NSV_ZU_FIXIERUNG", "NSV_ZU_DEPOSITION",
                "NSV_AB_MINERALDUENGER", "NSV_AB_ORGDUENGER", "NSV_AB_FUTTERMITTEL" };
            var saldo = new double[3];
            for (var i = 0; i < zeilen.Count; i++)
                for (var n = 0; n < 3; n++)
                    saldo[n] += typen[i].StartsWith("NSV_ZU") ? zeilen[i][n] : -zeilen[i][n];
            zeilen.Add(saldo);
            typen = typen.Concat(new[] { "NSV_SALDO" }).ToArray();

            var antwortZeilen = new JArray(zeilen.Select((z, i) => Zeile(typen[i], z, flaeche)));
            var saldoHa = antwortZeilen.Last;
            var mehrjaehrig = r["bilanzMehrjaehrig"] as JObject;
            var durchschnittN = new[] { (double)saldoHa["nfeldHa"], Zahl(mehrjaehrig, "nx-1") ?? 0, Zahl(mehrjaehrig, "nx-2") ?? 0 }.Average();
            var durchschnittP = new[] { (double)saldoHa["phosphorOxidHa"] }.Concat(Enumerable.Range(1, 5).Select(j => Zahl(mehrjaehrig, "px-" + j) ?? 0)).Average();

            var bericht = new[] { "Nährstoffvergleich " + (int)config["bilanzjahr"], "Fläche " + flaeche + " ha" }
                .Concat(antwortZeilen.Select(z => z["type"] + ": N " + z["nfeldGes"] + ", P2O5 " + z["phosphorOxidGes"] + ", K2O " + z["kaliumOxidGes"]))
                .Concat(new[] { "Mittel N " + Math.Round(durchschnittN, 1) + ", Mittel P2O5 " + Math.Round(durchschnittP, 1) }).ToArray();
            var antwort = new JObject
            {
                ["pdfData"] = Pdf(bericht),
                ["bilanzMehrjaehrigResponse"] = new JObject { ["durchschnittN"] = Math.Round(durchschnittN, 1), ["durchschnittP"] = Math.Round(durchschnittP, 1) },
                ["bilanzResponseZeilen"] = antwortZeilen
            };
            if ((bool?)config["stoffstrombilanz"] == true)
                antwort["pdfSsbData"] = Pdf(new[] { "Stoffstrombilanz " + (int)config["bilanzjahr"] }.Concat(bericht.Skip(1)).ToArray());
            return antwort;
        }

        /// <summary>N, P2O5 and K2O of a list of movements: menge × the contents of their container.</summary>
        private static double[] Naehrstoffe(JObject r, string liste, string menge, string container)
        {
            return new[] { "nGehalt", "p2o5Gehalt", "k2oGehalt" }
                .Select(g => Liste(r, liste).Sum(b => (Zahl(b, menge) ?? 0) * (Zahl(b[container] as JObject, g) ?? 0))).ToArray();
        }

        private static JObject Zeile(string typ, double[] ges, double flaeche)
        {
            Func<double, int> ha = w => flaeche > 0 ? (int)Math.Round(w / flaeche) : 0;
            return new JObject
            {
                ["type"] = typ, ["nbrutto"] = (int)Math.Round(ges[0]), ["nlager"] = (int)Math.Round(ges[0]), ["nfeldGes"] = (int)Math.Round(ges[0]), ["nfeldHa"] = ha(ges[0]),
                ["phosphorOxidGes"] = (int)Math.Round(ges[1]), ["phosphorOxidHa"] = ha(ges[1]),
                ["kaliumOxidGes"] = (int)Math.Round(ges[2]), ["kaliumOxidHa"] = ha(ges[2])
            };
        }

        /// <summary>The KULTUREN entry of kulturCode; a missing code or unknown crop is an error of the request.</summary>
        private static JObject Kultur(JObject r, PortalStandIn portal, List<JObject> fehler)
        {
            var code = (string)r["kulturCode"];
            var kultur = string.IsNullOrEmpty(code) ? null : portal.Eintrag("KULTUREN", code);
            if (kultur == null)
                Fehler(fehler, "kulturCode", string.IsNullOrEmpty(code) ? "Die Kultur fehlt." : "Unbekannte Kultur " + code + ".");
            return kultur;
        }

        private static void Datum(JObject r, List<JObject> fehler)
        {
            if (!DateTime.TryParseExact((string)r["beprobungsdatum"], "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out _))
                Fehler(fehler, "beprobungsdatum", "Das Beprobungsdatum fehlt oder hat nicht die Form JJJJ-MM-TT.");
        }

        private static void Fehler(List<JObject> fehler, string feld, string meldung)
        {
            fehler.Add(new JObject { ["source"] = "[request." + feld + "]", ["message"] = meldung });
        }

        private static double? Zahl(JObject o, string name)
        {
            var t = o?[name];
            if (t == null || t.Type == JTokenType.Null) return null;
            if (t.Type == JTokenType.Integer || t.Type == JTokenType.Float) return (double)t;
            return double.TryParse((string)t, NumberStyles.Float, CultureInfo.InvariantCulture, out var w) ? w : (double?)null;
        }

        private static IEnumerable<JObject> Liste(JObject r, string name)
        {
            return (r[name] as JArray)?.OfType<JObject>() ?? Enumerable.Empty<JObject>();
        }

        /// <summary>A one-page PDF (Helvetica, one line per entry) as base64.</summary>
        private static string Pdf(params string[] zeilen)
        {
            var latin1 = Encoding.GetEncoding("ISO-8859-1");
            var text = new StringBuilder("BT /F1 11 Tf 50 800 Td 15 TL\n");
            foreach (var z in zeilen)
                text.Append('(').Append(z.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") Tj T*\n");
            text.Append("ET");
            var objekte = new[]
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " + latin1.GetByteCount(text.ToString()) + " >>\nstream\n" + text + "\nendstream",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"
            };
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (var i = 0; i < objekte.Length; i++)
            {
                offsets.Add(latin1.GetByteCount(pdf.ToString()));
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objekte[i]).Append("\nendobj\n");
            }
            var xref = latin1.GetByteCount(pdf.ToString());
            pdf.Append("xref\n0 ").Append(objekte.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (var o in offsets)
                pdf.Append(o.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objekte.Length + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return Convert.ToBase64String(latin1.GetBytes(pdf.ToString()));
        }
    }
}
