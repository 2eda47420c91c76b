// Stand-in for the Aspose.Slides presentation engine, which is not served here (paid licence).
// It is no engine and no renderer: it reads and writes presentations stored as Open XML
// PresentationML packages (whatever the file's extension; the binary .ppt format is not read),
// keeps each slide, layout, master and notes slide as its XML, draws thumbnails as blank
// bitmaps of the slide's size and saves PDF as plain text pages. Only the members that the
// project calls exist. No licence is ever accepted.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Packaging;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace Aspose.Slides
{
    /// <summary>One slide, layout or master: its XML, the part it hangs on and, for slides, notes.</summary>
    internal class Part
    {
        internal XElement Xml;
        internal XElement Notes;
        /// <summary>Slide: its layout. Layout: its master.</summary>
        internal Part Parent;
        /// <summary>Masters only.</summary>
        internal List<Part> Layouts = new List<Part>();
        internal uint Id;

        internal Part Master
        {
            get { return Parent == null ? null : Parent.Parent; }
        }

        /// <summary>The text body of the notes: the body placeholder's, or the first one there is.</summary>
        internal XElement NotesBody()
        {
            var bodies = Deck.Shapes(Deck.Tree(Notes)).Select(s => s.Element(Deck.P + "txBody")).Where(b => b != null).ToList();
            return bodies.FirstOrDefault(b => b.Parent.Descendants(Deck.P + "ph").Any(ph => (string)ph.Attribute("type") == "body"))
                ?? bodies.FirstOrDefault();
        }

        internal string LayoutKey()
        {
            return (string)Xml.Attribute("type") + "|" + (string)Xml.Element(Deck.P + "cSld")?.Attribute("name");
        }
    }

    /// <summary>A presentation's parts, read from and written to a PresentationML package.</summary>
    internal class Deck
    {
        internal static readonly XNamespace P = "http://schemas.openxmlformats.org/presentationml/2006/main";
        internal static readonly XNamespace A = "http://schemas.openxmlformats.org/drawingml/2006/main";
        internal static readonly XNamespace R = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";
        const string RelBase = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/";
        const string TypeBase = "application/vnd.openxmlformats-officedocument.presentationml.";

        internal readonly List<Part> Slides = new List<Part>();
        internal readonly List<Part> Masters = new List<Part>();
        internal long Cx = 9144000, Cy = 6858000;
        internal readonly DocumentProperties Properties = new DocumentProperties();

        /// <summary>A new presentation: one master with one blank layout, and one empty slide.</summary>
        internal Deck()
        {
            var master = new Part { Id = 2147483648u, Xml = new XElement(P + "sldMaster", Ns(), Tree()) };
            master.Layouts.Add(new Part { Parent = master, Xml = new XElement(P + "sldLayout", Ns(), new XAttribute("type", "blank"),
                new XElement(P + "cSld", new XAttribute("name", "Blank"), new XElement(P + "spTree"))) });
            Masters.Add(master);
            Slides.Add(new Part { Id = 256, Parent = master.Layouts[0], Xml = new XElement(P + "sld", Ns(), Tree()) });
        }

        static object[] Ns()
        {
            return new object[] { new XAttribute(XNamespace.Xmlns + "p", P), new XAttribute(XNamespace.Xmlns + "a", A), new XAttribute(XNamespace.Xmlns + "r", R) };
        }

        static XElement Tree()
        {
            return new XElement(P + "cSld", new XElement(P + "spTree"));
        }

        /// <summary>Reads the whole package at once: the caller may close the stream afterwards.</summary>
        internal Deck(Stream stream)
        {
            var copy = new MemoryStream();
            stream.CopyTo(copy);
            using (var package = Package.Open(copy, FileMode.Open, FileAccess.Read))
            {
                PackagePart presentation = Target(package, null, "officeDocument").First();
                XElement root = Load(presentation);
                XElement size = root.Element(P + "sldSz");
                Cx = (long)size.Attribute("cx");
                Cy = (long)size.Attribute("cy");
                var layouts = new Dictionary<Uri, Part>();
                foreach (XElement id in root.Descendants(P + "sldMasterId"))
                {
                    PackagePart masterPart = Related(presentation, id);
                    var master = new Part { Id = (uint)id.Attribute("id"), Xml = Load(masterPart) };
                    foreach (PackagePart layoutPart in Target(package, masterPart, "slideLayout"))
                    {
                        var layout = new Part { Parent = master, Xml = Load(layoutPart) };
                        master.Layouts.Add(layout);
                        layouts[layoutPart.Uri] = layout;
                    }
                    Masters.Add(master);
                }
                foreach (XElement id in root.Descendants(P + "sldId"))
                {
                    PackagePart slidePart = Related(presentation, id);
                    Uri layoutUri = Target(package, slidePart, "slideLayout").Select(p => p.Uri).FirstOrDefault();
                    Part layout = null;
                    if (layoutUri != null)
                        layouts.TryGetValue(layoutUri, out layout);
                    PackagePart notes = Target(package, slidePart, "notesSlide").FirstOrDefault();
                    Slides.Add(new Part { Id = (uint)id.Attribute("id"), Xml = Load(slidePart), Parent = layout, Notes = notes == null ? null : Load(notes) });
                }
                ReadProperties(package);
            }
        }

        void ReadProperties(Package package)
        {
            PackageProperties core = package.PackageProperties;
            Properties.Author = core.Creator ?? "";
            Properties.Category = core.Category ?? "";
            Properties.Comments = core.Description ?? "";
            Properties.Keywords = core.Keywords ?? "";
            Properties.ContentStatus = core.ContentStatus ?? "";
            Properties.Subject = core.Subject ?? "";
            Properties.Title = core.Title ?? "";
            Properties.LastSavedBy = core.LastModifiedBy ?? "";
            Properties.CreatedTime = core.Created ?? DateTime.MinValue;
            Properties.LastSavedTime = core.Modified ?? DateTime.MinValue;
            PackagePart app = Target(package, null, "extended-properties").FirstOrDefault();
            if (app == null)
                return;
            XElement props = Load(app);
            Func<string, string> get = name => (string)props.Elements().FirstOrDefault(e => e.Name.LocalName == name) ?? "";
            Properties.Company = get("Company");
            Properties.Manager = get("Manager");
            Properties.NameOfApplication = get("Application");
        }

        static XElement Load(PackagePart part)
        {
            using (Stream s = part.GetStream(FileMode.Open, FileAccess.Read))
                return XDocument.Load(s).Root;
        }

        static IEnumerable<PackagePart> Target(Package package, PackagePart source, string type)
        {
            var rels = source == null ? package.GetRelationshipsByType(RelBase + type) : source.GetRelationshipsByType(RelBase + type);
            return rels.Where(r => r.TargetMode == TargetMode.Internal)
                .Select(r => package.GetPart(PackUriHelper.ResolvePartUri(source == null ? new Uri("/", UriKind.Relative) : source.Uri, r.TargetUri)));
        }

        static PackagePart Related(PackagePart source, XElement id)
        {
            PackageRelationship rel = source.GetRelationship((string)id.Attribute(R + "id"));
            return source.Package.GetPart(PackUriHelper.ResolvePartUri(source.Uri, rel.TargetUri));
        }

        /// <summary>Copies a master with its layouts into this deck, under a new id.</summary>
        internal Part AddMasterClone(Part master)
        {
            var clone = new Part { Id = Masters.Select(m => m.Id).DefaultIfEmpty(2147483647u).Max() + 1, Xml = new XElement(master.Xml) };
            clone.Layouts.AddRange(master.Layouts.Select(l => new Part { Parent = clone, Xml = new XElement(l.Xml) }));
            Masters.Add(clone);
            return clone;
        }

        /// <summary>The master's layout that matches the given one by type and name, or its first.</summary>
        internal static Part MatchLayout(Part master, Part layout)
        {
            return master.Layouts.FirstOrDefault(l => layout != null && l.LayoutKey() == layout.LayoutKey()) ?? master.Layouts.FirstOrDefault();
        }

        /// <summary>Copies a slide and its notes to the given index, on the given master of this deck.</summary>
        internal Part CloneSlide(Part slide, Part master, int index)
        {
            var clone = new Part
            {
                Id = Slides.Select(s => s.Id).DefaultIfEmpty(255u).Max() + 1,
                Xml = new XElement(slide.Xml),
                Notes = slide.Notes == null ? null : new XElement(slide.Notes),
                Parent = MatchLayout(master, slide.Parent)
            };
            Slides.Insert(Math.Max(0, Math.Min(index, Slides.Count)), clone);
            return clone;
        }

        internal System.Drawing.Bitmap Thumbnail(float scaleX, float scaleY)
        {
            return new System.Drawing.Bitmap((int)Math.Round(Cx / 12700.0 * scaleX), (int)Math.Round(Cy / 12700.0 * scaleY));
        }

        /// <summary>Writes the slides in order with their layouts, masters, notes and the document properties.</summary>
        internal void Write(string path)
        {
            using (var package = Package.Open(path, FileMode.Create))
            {
                var presentationXml = new XElement(P + "presentation", Ns());
                PackagePart presentation = Create(package, "/ppt/presentation.xml", "presentation.main+xml", null);
                package.CreateRelationship(presentation.Uri, TargetMode.Internal, RelBase + "officeDocument");
                var layoutUris = new Dictionary<Part, Uri>();
                var masterIds = new XElement(P + "sldMasterIdLst");
                uint layoutId = Masters.Select(m => m.Id).DefaultIfEmpty(2147483648u).Max();
                for (int m = 0; m < Masters.Count; m++)
                {
                    Part master = Masters[m];
                    XElement xml = new XElement(master.Xml);
                    xml.Elements(P + "sldLayoutIdLst").Remove();
                    var layoutIds = new XElement(P + "sldLayoutIdLst");
                    PackagePart masterPart = Create(package, "/ppt/slideMasters/slideMaster" + (m + 1) + ".xml", "slideMaster+xml", xml);
                    for (int l = 0; l < master.Layouts.Count; l++)
                    {
                        Uri uri = new Uri("/ppt/slideLayouts/slideLayout" + (layoutUris.Count + 1) + ".xml", UriKind.Relative);
                        PackagePart layoutPart = Create(package, uri.OriginalString, "slideLayout+xml", master.Layouts[l].Xml);
                        layoutPart.CreateRelationship(masterPart.Uri, TargetMode.Internal, RelBase + "slideMaster");
                        string rid = masterPart.CreateRelationship(uri, TargetMode.Internal, RelBase + "slideLayout").Id;
                        layoutIds.Add(new XElement(P + "sldLayoutId", new XAttribute("id", ++layoutId), new XAttribute(R + "id", rid)));
                        layoutUris[master.Layouts[l]] = uri;
                    }
                    xml.Add(layoutIds);
                    Save(masterPart, xml);
                    string masterRid = presentation.CreateRelationship(masterPart.Uri, TargetMode.Internal, RelBase + "slideMaster").Id;
                    masterIds.Add(new XElement(P + "sldMasterId", new XAttribute("id", master.Id), new XAttribute(R + "id", masterRid)));
                }
                var slideIds = new XElement(P + "sldIdLst");
                for (int s = 0; s < Slides.Count; s++)
                {
                    Part slide = Slides[s];
                    // A slide is written with only its layout and notes relationships, because the
                    // reader keeps nothing else: pictures, media, charts and other parts a slide
                    // refers to are neither read nor written in this stub, whereas Aspose.Slides
                    // carries them over with the slide.
                    PackagePart slidePart = Create(package, "/ppt/slides/slide" + (s + 1) + ".xml", "slide+xml", slide.Xml);
                    Uri layoutUri;
                    if (slide.Parent != null && layoutUris.TryGetValue(slide.Parent, out layoutUri))
                        slidePart.CreateRelationship(layoutUri, TargetMode.Internal, RelBase + "slideLayout");
                    if (slide.Notes != null)
                    {
                        PackagePart notes = Create(package, "/ppt/notesSlides/notesSlide" + (s + 1) + ".xml", "notesSlide+xml", slide.Notes);
                        slidePart.CreateRelationship(notes.Uri, TargetMode.Internal, RelBase + "notesSlide");
                    }
                    string rid = presentation.CreateRelationship(slidePart.Uri, TargetMode.Internal, RelBase + "slide").Id;
                    slideIds.Add(new XElement(P + "sldId", new XAttribute("id", slide.Id), new XAttribute(R + "id", rid)));
                }
                presentationXml.Add(masterIds, slideIds, new XElement(P + "sldSz", new XAttribute("cx", Cx), new XAttribute("cy", Cy)),
                    new XElement(P + "notesSz", new XAttribute("cx", Cy), new XAttribute("cy", Cx)));
                Save(presentation, presentationXml);
                WriteProperties(package);
            }
        }

        void WriteProperties(Package package)
        {
            PackageProperties core = package.PackageProperties;
            core.Creator = Properties.Author;
            core.Category = Properties.Category;
            core.Description = Properties.Comments;
            core.Keywords = Properties.Keywords;
            core.ContentStatus = Properties.ContentStatus;
            core.Subject = Properties.Subject;
            core.Title = Properties.Title;
            core.LastModifiedBy = Properties.LastSavedBy;
            core.Created = Properties.CreatedTime;
            core.Modified = Properties.LastSavedTime;
            XNamespace ep = "http://schemas.openxmlformats.org/officeDocument/2006/extended-properties";
            var app = new XElement(ep + "Properties", new XElement(ep + "Application", Properties.NameOfApplication),
                new XElement(ep + "Company", Properties.Company), new XElement(ep + "Manager", Properties.Manager));
            PackagePart part = package.CreatePart(new Uri("/docProps/app.xml", UriKind.Relative), "application/vnd.openxmlformats-officedocument.extended-properties+xml");
            Save(part, app);
            package.CreateRelationship(part.Uri, TargetMode.Internal, RelBase + "extended-properties");
        }

        static PackagePart Create(Package package, string uri, string type, XElement xml)
        {
            PackagePart part = package.CreatePart(new Uri(uri, UriKind.Relative), TypeBase + type);
            if (xml != null)
                Save(part, xml);
            return part;
        }

        static void Save(PackagePart part, XElement xml)
        {
            using (Stream s = part.GetStream(FileMode.Create, FileAccess.Write))
                new XDocument(new XDeclaration("1.0", "UTF-8", "yes"), xml).Save(s);
        }

        internal static IEnumerable<XElement> Shapes(XElement tree)
        {
            return tree == null ? Enumerable.Empty<XElement>() : tree.Elements().Where(e =>
                e.Name == P + "sp" || e.Name == P + "grpSp" || e.Name == P + "graphicFrame" || e.Name == P + "pic" || e.Name == P + "cxnSp");
        }

        internal static XElement Tree(XElement root)
        {
            return root == null ? null : root.Element(P + "cSld")?.Element(P + "spTree");
        }

        internal static string Text(XElement paragraph)
        {
            return string.Concat(paragraph.Descendants(A + "t").Select(t => t.Value));
        }

        /// <summary>A plain PDF: one page of the slide's size per slide, holding its paragraphs as lines of text.</summary>
        internal void SavePdf(string path)
        {
            var objects = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>", null, "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
            var kids = new StringBuilder();
            double width = Cx / 12700.0, height = Cy / 12700.0;
            foreach (Part slide in Slides)
            {
                var content = new StringBuilder("BT /F1 18 Tf 20 TL 36 " + (height - 48).ToString(CultureInfo.InvariantCulture) + " Td\n");
                // Each a:p anywhere in the slide's own XML, table cells included, becomes one line
                // in 18-point Helvetica with 20-point leading. Text from layouts and masters is
                // left out, and so are pictures, positions and formatting, whereas Aspose.Slides
                // draws the slide as laid out. On the default 540-point-high page, the first line
                // sits at 492, so about 25 lines fit before the bottom edge and any later lines
                // fall below the page.
                foreach (XElement paragraph in slide.Xml.Descendants(A + "p"))
                    content.Append("(" + PdfText(Text(paragraph)) + ") Tj T*\n");
                content.Append("ET");
                objects.Add("<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream");
                objects.Add(string.Format(CultureInfo.InvariantCulture, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R >> >> /Contents {2} 0 R >>", width, height, objects.Count));
                kids.Append(objects.Count + " 0 R ");
            }
            objects[1] = "<< /Type /Pages /Kids [" + kids + "] /Count " + Slides.Count + " >>";
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(pdf.Length);
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objects[i]).Append("\nendobj\n");
            }
            int xref = pdf.Length;
            pdf.Append("xref\n0 ").Append(objects.Count + 1).Append("\n0000000000 65535 f \n");
            foreach (int offset in offsets)
                pdf.Append(offset.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objects.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            File.WriteAllText(path, pdf.ToString(), Encoding.ASCII);
        }

        static string PdfText(string text)
        {
            var sb = new StringBuilder();
            foreach (char c in text)
                sb.Append(c < 32 || c > 126 ? "?" : c == '(' || c == ')' || c == '\\' ? "\\" + c : c.ToString());
            return sb.ToString();
        }
    }

    public class DocumentProperties
    {
        public string Author { get; set; } = "";
        public string Category { get; set; } = "";
        public string Comments { get; set; } = "";
        public string Company { get; set; } = "";
        public string Keywords { get; set; } = "";
        public string Manager { get; set; } = "";
        public string ContentStatus { get; set; } = "";
        public string Subject { get; set; } = "";
        public string Title { get; set; } = "";
        public string LastSavedBy { get; set; } = "";
        public string NameOfApplication { get; set; } = "";
        public DateTime CreatedTime { get; set; }
        public DateTime LastSavedTime { get; set; }
    }

    /// <summary>No licence passes: every licence is refused.</summary>
    public class License
    {
        public void SetLicense(Stream stream)
        {
            throw new InvalidOperationException("The licence is refused: the presentation engine stand-in accepts no licence.");
        }
    }
}

namespace Aspose.Slides.Export
{
    public enum SaveFormat
    {
        Pdf
    }
}
