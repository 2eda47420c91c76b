// Stand-in for the Aspose.Slides Open XML API (PresentationEx, SlideEx, ShapeEx): see Deck.cs.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Aspose.Slides.Export;

namespace Aspose.Slides.Pptx
{
    public class PresentationEx
    {
        internal readonly Deck Deck;

        public PresentationEx()
        {
            Deck = new Deck();
        }

        public PresentationEx(Stream stream)
        {
            Deck = new Deck(stream);
        }

        public SlideExCollection Slides
        {
            get { return new SlideExCollection(Deck); }
        }

        public MasterSlideExCollection Masters
        {
            get { return new MasterSlideExCollection(Deck); }
        }

        public DocumentProperties DocumentProperties
        {
            get { return Deck.Properties; }
        }

        /// <summary>Null when no slide has that id.</summary>
        public SlideEx GetSlideById(uint id)
        {
            Part slide = Deck.Slides.FirstOrDefault(s => s.Id == id);
            return slide == null ? null : new SlideEx(slide, Deck);
        }

        public void Write(string path)
        {
            Deck.Write(path);
        }

        /// <summary>
        /// The format argument is ignored and a text-only PDF is always written, whereas
        /// Aspose.Slides writes the format that is asked for.
        /// </summary>
        public void Save(string path, SaveFormat format)
        {
            Deck.SavePdf(path);
        }
    }

    public class SlideExCollection
    {
        readonly Deck deck;

        internal SlideExCollection(Deck deck)
        {
            this.deck = deck;
        }

        public int Count
        {
            get { return deck.Slides.Count; }
        }

        public SlideEx this[int index]
        {
            get { return new SlideEx(deck.Slides[index], deck); }
        }

        /// <summary>Appends a copy of the slide on the given master of this presentation.</summary>
        public SlideEx AddClone(SlideEx slide, MasterSlideEx master)
        {
            return new SlideEx(deck.CloneSlide(slide.Part, master.Part, deck.Slides.Count), deck);
        }

        public void RemoveAt(int index)
        {
            deck.Slides.RemoveAt(index);
        }
    }

    public class MasterSlideExCollection
    {
        readonly Deck deck;

        internal MasterSlideExCollection(Deck deck)
        {
            this.deck = deck;
        }

        public int Count
        {
            get { return deck.Masters.Count; }
        }

        public MasterSlideEx this[int index]
        {
            get { return new MasterSlideEx(deck.Masters[index]); }
        }

        /// <summary>Copies the master with its layouts into this presentation; returns the copy's index.</summary>
        public int AddClone(MasterSlideEx master)
        {
            deck.AddMasterClone(master.Part);
            return deck.Masters.Count - 1;
        }

        /// <summary>Drops the masters that no slide uses.</summary>
        public void RemoveUnused(bool ignorePreserveField)
        {
            // The flag is ignored here: every master that no slide sits on is dropped.
            // Aspose.Slides spares masters marked to be preserved unless the flag is true.
            deck.Masters.RemoveAll(m => !deck.Slides.Any(s => s.Master == m));
        }
    }

    /// <summary>What slides, layouts, masters and notes slides share: their shapes.</summary>
    public class BaseSlideEx
    {
        internal readonly Part Part;
        readonly XElement xml;

        internal BaseSlideEx(Part part, XElement xml)
        {
            Part = part;
            this.xml = xml;
        }

        public ShapeExCollection Shapes
        {
            get { return new ShapeExCollection(Deck.Tree(xml)); }
        }
    }

    public class SlideEx : BaseSlideEx
    {
        readonly Deck deck;

        internal SlideEx(Part part, Deck deck) : base(part, part.Xml)
        {
            this.deck = deck;
        }

        public uint SlideId
        {
            get { return Part.Id; }
        }

        public int SlideNumber
        {
            get { return deck.Slides.IndexOf(Part) + 1; }
        }

        public LayoutSlideEx LayoutSlide
        {
            get { return Part.Parent == null ? null : new LayoutSlideEx(Part.Parent); }
        }

        /// <summary>Null when the slide has no notes.</summary>
        public NotesSlideEx NotesSlide
        {
            get { return Part.Notes == null ? null : new NotesSlideEx(Part); }
        }

        /// <summary>A blank bitmap of the slide's size in points times the scale.</summary>
        public System.Drawing.Bitmap GetThumbnail(float scaleX, float scaleY)
        {
            return deck.Thumbnail(scaleX, scaleY);
        }
    }

    public class LayoutSlideEx : BaseSlideEx
    {
        internal LayoutSlideEx(Part part) : base(part, part.Xml)
        {
        }

        public MasterSlideEx MasterSlide
        {
            get { return new MasterSlideEx(Part.Parent); }
        }
    }

    public class MasterSlideEx : BaseSlideEx
    {
        internal MasterSlideEx(Part part) : base(part, part.Xml)
        {
        }

        /// <summary>Two views of one master are equal.</summary>
        public override bool Equals(object obj)
        {
            MasterSlideEx other = obj as MasterSlideEx;
            return other != null && other.Part == Part;
        }

        public override int GetHashCode()
        {
            return Part.GetHashCode();
        }
    }

    public class NotesSlideEx : BaseSlideEx
    {
        internal NotesSlideEx(Part slide) : base(slide, slide.Notes)
        {
        }
    }

    /// <summary>The shapes of a shape tree, in document order.</summary>
    public class ShapeExCollection : List<ShapeEx>
    {
        internal ShapeExCollection(XElement tree) : base(Deck.Shapes(tree).Select(ShapeEx.Of))
        {
        }
    }

    public class ShapeEx
    {
        internal readonly XElement Xml;

        internal ShapeEx(XElement xml)
        {
            Xml = xml;
        }

        /// <summary>A group for p:grpSp, an auto shape for p:sp, a table for a frame holding a:tbl.</summary>
        internal static ShapeEx Of(XElement xml)
        {
            if (xml.Name == Deck.P + "grpSp")
                return new GroupShapeEx(xml);
            if (xml.Name == Deck.P + "sp")
                return new AutoShapeEx(xml);
            if (xml.Descendants(Deck.A + "tbl").Any())
                return new TableEx(xml);
            return new ShapeEx(xml);
        }
    }

    public class GroupShapeEx : ShapeEx
    {
        internal GroupShapeEx(XElement xml) : base(xml)
        {
        }

        public ShapeExCollection Shapes
        {
            get { return new ShapeExCollection(Xml); }
        }
    }

    public class AutoShapeEx : ShapeEx
    {
        internal AutoShapeEx(XElement xml) : base(xml)
        {
        }

        /// <summary>Null when the shape has no text body.</summary>
        public TextFrameEx TextFrame
        {
            get
            {
                XElement body = Xml.Element(Deck.P + "txBody");
                return body == null ? null : new TextFrameEx(body);
            }
        }
    }

    public class TableEx : ShapeEx
    {
        internal TableEx(XElement xml) : base(xml)
        {
        }

        public List<RowEx> Rows
        {
            get { return Xml.Descendants(Deck.A + "tbl").First().Elements(Deck.A + "tr").Select(r => new RowEx(r)).ToList(); }
        }
    }

    /// <summary>The cells of one table row.</summary>
    public class RowEx : List<CellEx>
    {
        internal RowEx(XElement row) : base(row.Elements(Deck.A + "tc").Select(c => new CellEx(c)))
        {
        }
    }

    public class CellEx
    {
        readonly XElement cell;

        internal CellEx(XElement cell)
        {
            this.cell = cell;
        }

        public TextFrameEx TextFrame
        {
            get { return new TextFrameEx(cell.Element(Deck.A + "txBody")); }
        }
    }

    public class TextFrameEx
    {
        readonly XElement body;

        internal TextFrameEx(XElement body)
        {
            this.body = body;
        }

        public ParagraphExCollection Paragraphs
        {
            get { return new ParagraphExCollection(body); }
        }

        /// <summary>The paragraphs' text, one paragraph a line.</summary>
        public string Text
        {
            get { return string.Join("\r", Paragraphs.Select(p => p.Text)); }
        }
    }

    public class ParagraphExCollection : List<ParagraphEx>
    {
        internal ParagraphExCollection(XElement body)
            : base(body == null ? Enumerable.Empty<ParagraphEx>() : body.Elements(Deck.A + "p").Select(p => new ParagraphEx(p)))
        {
        }
    }

    public class ParagraphEx
    {
        readonly XElement paragraph;

        internal ParagraphEx(XElement paragraph)
        {
            this.paragraph = paragraph;
        }

        public string Text
        {
            get { return Deck.Text(paragraph); }
        }
    }
}
