// Stand-in for the Aspose.Slides old-format API (Presentation, Slide, Shape): see Deck.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Aspose.Slides.Export;

namespace Aspose.Slides
{
    public class Presentation
    {
        internal readonly Deck Deck;

        public Presentation()
        {
            Deck = new Deck();
        }

        public Presentation(Stream stream)
        {
            Deck = new Deck(stream);
        }

        public Presentation(string path)
        {
            using (FileStream stream = File.OpenRead(path))
                Deck = new Deck(stream);
        }

        public SlideCollection Slides
        {
            get { return new SlideCollection(this); }
        }

        public DocumentProperties DocumentProperties
        {
            get { return Deck.Properties; }
        }

        /// <summary>1-based; null when there is no slide at that position.</summary>
        public Slide GetSlideByPosition(int position)
        {
            return position >= 1 && position <= Deck.Slides.Count ? new Slide(Deck.Slides[position - 1], this) : null;
        }

        /// <summary>Finds slides and masters alike; null when no part has that id.</summary>
        public Slide GetSlideById(uint id)
        {
            Part part = Deck.Slides.Concat(Deck.Masters).FirstOrDefault(p => p.Id == id);
            return part == null ? null : new Slide(part, this);
        }

        /// <summary>
        /// Copies the slide into dest at the 1-based position (clamped to the slide list). Its master
        /// is copied once per source master: idMap maps the source master's id to the copy's id.
        /// </summary>
        public Slide CloneSlide(Slide slide, int position, Presentation dest, SortedList idMap)
        {
            Part source = slide.Part.Master;
            Part master = dest.Deck.Masters.FirstOrDefault();
            if (source != null && idMap.ContainsKey(source.Id))
                master = dest.Deck.Masters.First(m => m.Id == (uint)idMap[source.Id]);
            else if (source != null)
            {
                master = dest.Deck.AddMasterClone(source);
                idMap.Add(source.Id, master.Id);
            }
            return new Slide(dest.Deck.CloneSlide(slide.Part, master, position - 1), dest);
        }

        public void Write(string path)
        {
            Deck.Write(path);
        }

        public void Save(string path, SaveFormat format)
        {
            Deck.SavePdf(path);
        }
    }

    public class SlideCollection
    {
        readonly Presentation owner;

        internal SlideCollection(Presentation owner)
        {
            this.owner = owner;
        }

        public int Count
        {
            get { return owner.Deck.Slides.Count; }
        }

        public int LastSlidePosition
        {
            get { return owner.Deck.Slides.Count; }
        }

        public void Remove(Slide slide)
        {
            owner.Deck.Slides.Remove(slide.Part);
        }

        public void RemoveAt(int index)
        {
            owner.Deck.Slides.RemoveAt(index);
        }
    }

    /// <summary>A slide, or a master when found by the master's id.</summary>
    public class Slide
    {
        internal readonly Part Part;
        readonly Presentation owner;

        internal Slide(Part part, Presentation owner)
        {
            Part = part;
            this.owner = owner;
        }

        public uint SlideId
        {
            get { return Part.Id; }
        }

        public int SlidePosition
        {
            get { return owner.Deck.Slides.IndexOf(Part) + 1; }
        }

        public uint MasterId
        {
            get { return Part.Master == null ? 0 : Part.Master.Id; }
        }

        public ShapeCollection Shapes
        {
            get { return new ShapeCollection(Deck.Tree(Part.Xml)); }
        }

        /// <summary>Null when the slide has no notes.</summary>
        public Notes Notes
        {
            get { return Part.Notes == null ? null : new Notes(Part.NotesBody()); }
        }

        /// <summary>A blank bitmap of the slide's size in points times the scale.</summary>
        public System.Drawing.Bitmap GetThumbnail(float scaleX, float scaleY)
        {
            return owner.Deck.Thumbnail(scaleX, scaleY);
        }

        /// <summary>Gives the slide an empty notes slide unless it has one.</summary>
        public void AddNotes()
        {
            if (Part.Notes == null)
                Part.Notes = new XElement(Deck.P + "notes", new XElement(Deck.P + "cSld", new XElement(Deck.P + "spTree",
                    new XElement(Deck.P + "sp", new XElement(Deck.P + "nvSpPr", new XElement(Deck.P + "nvPr", new XElement(Deck.P + "ph", new XAttribute("type", "body")))),
                        new XElement(Deck.P + "txBody", new XElement(Deck.A + "bodyPr"))))));
        }

        /// <summary>Moves the slide onto a layout of the given master: the one matching its own, or the first.</summary>
        public void ChangeMaster(Slide master)
        {
            Part.Parent = Deck.MatchLayout(master.Part, Part.Parent);
        }
    }

    public class Notes
    {
        readonly XElement body;

        internal Notes(XElement body)
        {
            this.body = body;
        }

        public ParagraphCollection Paragraphs
        {
            get { return new ParagraphCollection(body); }
        }

        public string Text
        {
            get { return string.Join("\r", Paragraphs.Select(p => p.Text)); }
        }
    }

    /// <summary>The shapes of a shape tree, in document order.</summary>
    public class ShapeCollection : List<Shape>
    {
        internal ShapeCollection(XElement tree) : base(Deck.Shapes(tree).Select(x => x.Name == Deck.P + "grpSp" ? new GroupShape(x) : new Shape(x)))
        {
        }
    }

    public class Shape
    {
        internal readonly XElement Xml;

        internal Shape(XElement xml)
        {
            Xml = xml;
        }

        /// <summary>
        /// Null unless the shape is a placeholder. Title, body and object placeholders with a text
        /// body are text holders.
        /// </summary>
        public Placeholder Placeholder
        {
            get
            {
                XElement ph = Xml.Elements().Elements(Deck.P + "nvPr").Elements(Deck.P + "ph").FirstOrDefault();
                if (ph == null)
                    return null;
                string type = (string)ph.Attribute("type") ?? "obj";
                XElement body = Xml.Element(Deck.P + "txBody");
                bool text = body != null && new[] { "title", "ctrTitle", "subTitle", "body", "obj" }.Contains(type);
                return text ? new TextHolder(body) : new Placeholder();
            }
        }

        public bool IsTextHolder
        {
            get { return Placeholder is TextHolder; }
        }

        /// <summary>Null when the shape has no text body.</summary>
        public TextFrame TextFrame
        {
            get
            {
                XElement body = Xml.Element(Deck.P + "txBody");
                return body == null ? null : new TextFrame(body);
            }
        }
    }

    public class GroupShape : Shape
    {
        internal GroupShape(XElement xml) : base(xml)
        {
        }

        public ShapeCollection Shapes
        {
            get { return new ShapeCollection(Xml); }
        }
    }

    public class Placeholder
    {
    }

    public class TextHolder : Placeholder
    {
        readonly XElement body;

        internal TextHolder(XElement body)
        {
            this.body = body;
        }

        public ParagraphCollection Paragraphs
        {
            get { return new ParagraphCollection(body); }
        }
    }

    public class TextFrame
    {
        readonly XElement body;

        internal TextFrame(XElement body)
        {
            this.body = body;
        }

        public ParagraphCollection Paragraphs
        {
            get { return new ParagraphCollection(body); }
        }
    }

    /// <summary>The paragraphs of a text body; changes go straight into the body's XML.</summary>
    public class ParagraphCollection : IEnumerable<Paragraph>
    {
        readonly XElement body;

        internal ParagraphCollection(XElement body)
        {
            this.body = body;
        }

        public int Count
        {
            get { return body == null ? 0 : body.Elements(Deck.A + "p").Count(); }
        }

        public Paragraph this[int index]
        {
            get { return new Paragraph(body.Elements(Deck.A + "p").ElementAt(index)); }
        }

        public void Clear()
        {
            body.Elements(Deck.A + "p").Remove();
        }

        public void Add(Paragraph paragraph)
        {
            body.Add(paragraph.Xml);
        }

        public IEnumerator<Paragraph> GetEnumerator()
        {
            IEnumerable<XElement> paragraphs = body == null ? Enumerable.Empty<XElement>() : body.Elements(Deck.A + "p").ToList();
            return paragraphs.Select(p => new Paragraph(p)).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public class Paragraph
    {
        internal readonly XElement Xml;

        internal Paragraph(XElement xml)
        {
            Xml = xml;
        }

        /// <summary>A copy of the paragraph, not yet in any text body.</summary>
        public Paragraph(Paragraph paragraph)
        {
            Xml = new XElement(paragraph.Xml);
        }

        public string Text
        {
            get { return Deck.Text(Xml); }
        }
    }
}
