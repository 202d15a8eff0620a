// Stand-in for Microsoft Visio's object model (Microsoft.Office.Interop.Visio), which can't be had
// here. A drawing keeps its shapes in memory; a stencil is a text file, one master name a line.
// Dropping raises ShapeAdded, deleting a selection asks QueryCancelSelectionDelete first, closing a
// document raises BeforeDocumentClose, as Visio does for an add-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.Visio
{
    public delegate void ShapeAddedHandler(Shape Shape);
    public delegate void DocumentHandler(Document doc);
    public delegate bool QueryCancelSelectionDeleteHandler(Selection Selection);

    [ProgId("Visio.Application")]
    public class Application
    {
        public Application()
        {
            Documents = new Documents(this);
            ActiveWindow = new Window();
            RunningObjects.Register("Visio.Application", this);
        }

        public string Name => "Visio";
        public Documents Documents { get; }
        public Window ActiveWindow { get; }
        public CommandBars CommandBars { get; } = new CommandBars("Drawing Object Selected");
        public Page ActivePage => Documents.ActiveDrawing?.Pages[1];

        public event ShapeAddedHandler ShapeAdded;
        public event DocumentHandler BeforeDocumentClose;
        public event QueryCancelSelectionDeleteHandler QueryCancelSelectionDelete;

        /// <summary>Runs one of Visio's own menu commands; none of them changes the drawing here.</summary>
        public void DoCmd(short CommandID) { }

        internal void OnShapeAdded(Shape shape) => ShapeAdded?.Invoke(shape);
        internal void OnBeforeDocumentClose(Document doc) => BeforeDocumentClose?.Invoke(doc);

        /// <summary>True when any handler cancels the deletion.</summary>
        internal bool OnQueryCancelSelectionDelete(Selection selection) =>
            QueryCancelSelectionDelete != null && QueryCancelSelectionDelete.GetInvocationList()
                .Cast<QueryCancelSelectionDeleteHandler>().Select(handler => handler(selection)).ToList().Contains(true);
    }

    public class Window
    {
        public Selection Selection { get; set; } = new Selection();
    }

    public class Documents : IEnumerable
    {
        private readonly Application app;
        private readonly List<Document> docs = new List<Document>();
        private int drawings;

        internal Documents(Application app) { this.app = app; }

        public int Count => docs.Count;
        public Document this[string name] => Find(name) ?? throw new ArgumentException("No document named " + name);
        internal Document ActiveDrawing => docs.LastOrDefault(d => d.Pages.Count > 0);
        public IEnumerator GetEnumerator() => docs.GetEnumerator();

        /// <summary>Opens a stencil file; one already open is returned as it is.</summary>
        public Document Open(string FileName)
        {
            var name = FileName.Substring(FileName.LastIndexOfAny(new[] { '\\', '/' }) + 1);
            if (Find(name) != null) return Find(name);
            var doc = new Document(app, name, FileName);
            foreach (var line in File.ReadAllLines(FileName).Where(l => l.Trim() != ""))
                doc.Masters.Add(new Master(app, doc, line.Trim(), doc.Masters.Count + 1));
            docs.Add(doc);
            return doc;
        }

        /// <summary>A new drawing of one page, made the active one.</summary>
        public Document Add(string FileName)
        {
            // FileName is ignored, so every new drawing starts blank, whereas Visio would base it
            // on the named template and open that template's stencils.
            var doc = new Document(app, "Drawing" + ++drawings, "");
            doc.Pages.Add(new Page(app, doc));
            docs.Add(doc);
            app.ActiveWindow.Selection = new Selection();
            return doc;
        }

        internal void Remove(Document doc) => docs.Remove(doc);
        private Document Find(string name) => docs.FirstOrDefault(d => d.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
    }

    public class Document
    {
        internal Document(Application app, string name, string fullName)
        {
            Application = app;
            Name = Title = name;
            FullName = fullName;
            Path = fullName == "" ? "" : System.IO.Path.GetDirectoryName(fullName);
        }

        public Application Application { get; }
        public string Name { get; }
        public string FullName { get; }
        public string Path { get; }
        public Masters Masters { get; } = new Masters();
        public Pages Pages { get; } = new Pages();
        public ArrayList Styles => styles;
        private readonly ArrayList styles = new ArrayList();

        public void Close()
        {
            Application.OnBeforeDocumentClose(this);
            Application.Documents.Remove(this);
        }

        // Read by the add-in's logging dump alone.
        public string AlternateNames = "", Category = "", ClassID = "", Company = "", CustomMenusFile = "",
            CustomToolbarsFile = "", DefaultFillStyle = "", DefaultGuideStyle = "", DefaultLineStyle = "",
            DefaultStyle = "", DefaultTextStyle = "", Description = "", FullBuildNumberCreated = "",
            FullBuildNumberEdited = "", HyperlinkBase = "", Keywords = "", Manager = "", Printer = "",
            ProgID = "", Subject = "", Template = "", Title = "";
        public bool AutoRecover, DynamicGridEnabled, GlueEnabled = true, InPlace, MacrosEnabled, PersistsEvents,
            PrintCenteredH, PrintCenteredV, PrintFitOnPages, PrintLandscape, ReadOnly, RemovePersonalInformation,
            Saved, SnapEnabled = true, UndoEnabled = true;
        public int BuildNumberCreated, BuildNumberEdited, GlueSettings, ID, Language, Mode, PaperSize,
            PrintPagesAcross = 1, PrintPagesDown = 1, Protection, SavePreviewMode, SnapExtensions, SnapSettings,
            Stat, Type, Version, ZoomBehavior;
        public double LeftMargin, PrintScale = 1, RightMargin, SnapAngles, TopMargin;
        public object Colors, Container, CustomMenus, CustomToolbars, DocumentSheet, GestureFormatSheet,
            OLEObjects, SharedWorkspace;
        public ArrayList EventList = new ArrayList(), Fonts = new ArrayList();
        public DateTime Time = DateTime.Now, TimeCreated = DateTime.Now, TimeEdited = DateTime.Now, TimePrinted, TimeSaved;
    }

    public class Masters : IEnumerable
    {
        private readonly List<Master> masters = new List<Master>();
        public int Count => masters.Count;
        public Master this[string name] => masters.FirstOrDefault(m => m.Name == name)
            ?? throw new ArgumentException("No master named " + name);
        public IEnumerator GetEnumerator() => masters.GetEnumerator();
        internal void Add(Master master) => masters.Add(master);
    }

    public class Master
    {
        internal Master(Application app, Document doc, string name, int index)
        {
            Application = app;
            Document = doc;
            Name = NameU = name;
            Index = IndexInStencil = ID = index;
        }

        public Application Application { get; }
        public Document Document { get; }
        public string Name { get; }
        public bool OneD => Name == "Dynamic connector";

        // Read by the add-in's logging dump alone.
        public string NameU, AlignName = "", BaseID = "", NewBaseID = "", Prompt = "", UniqueID = "";
        public int ID, Index, IndexInStencil, Layers, PatternFlags, Stat;
        public bool EditCopy, Hidden, IsChanged, MatchByName, PersistsEvents;
        public object Connects, EventList, OLEObjects, Original, PageSheet;
        public ArrayList Shapes = new ArrayList();
    }

    public class Pages : IEnumerable
    {
        private readonly List<Page> pages = new List<Page>();
        public int Count => pages.Count;
        public Page this[int index] => pages[index - 1];
        public IEnumerator GetEnumerator() => pages.GetEnumerator();
        internal void Add(Page page) => pages.Add(page);
    }

    public class Page
    {
        private int lastId;

        internal Page(Application app, Document doc)
        {
            Application = app;
            Document = doc;
        }

        public Application Application { get; }
        public Document Document { get; }
        /// <summary>
        /// Every page is named "Page-1" here, while Visio gives each page its own name by order or
        /// by what the user set.
        /// </summary>
        public string Name => "Page-1";
        public string NameU => Name;
        public Shapes Shapes { get; } = new Shapes();
        /// <summary>
        /// This gives a list of glued cells, not the Connects collection of Connect objects that
        /// Visio's Page.Connects returns.
        /// </summary>
        public List<Cell> Connects => Shapes.Cast<Shape>().SelectMany(s => s.GluedCells).ToList();

        /// <summary>Drops a master with its pin at (xPos, yPos), then raises ShapeAdded.</summary>
        public Shape Drop(Master ObjectToDrop, double xPos, double yPos)
        {
            var shape = new Shape(this, ObjectToDrop, ++lastId);
            shape.Cells("PinX").ResultIU = xPos;
            shape.Cells("PinY").ResultIU = yPos;
            Shapes.Add(shape);
            Application.OnShapeAdded(shape);
            return shape;
        }

        // Read by the add-in's logging dump alone.
        public bool Background, PersistsEvents;
        public object BackPage, OLEObjects, PageSheet;
        public ArrayList EventList = new ArrayList(), Layers = new ArrayList();
        public int ID, Index = 1, PrintTileCount = 1, Stat;
    }

    public class Shapes : IEnumerable
    {
        private readonly List<Shape> shapes = new List<Shape>();
        public int Count => shapes.Count;
        public Shape this[string name] => shapes.FirstOrDefault(s => s.Name == name)
            ?? throw new ArgumentException("No shape named " + name);
        public IEnumerator GetEnumerator() => shapes.ToList().GetEnumerator();
        internal void Add(Shape shape) => shapes.Add(shape);
        internal void Remove(Shape shape) => shapes.Remove(shape);
    }

    public class Shape
    {
        private readonly Dictionary<string, Cell> cells = new Dictionary<string, Cell>();

        internal Shape(Page page, Master master, int id)
        {
            Page = page;
            Master = master;
            ID = id;
            Name = master.Name + "." + id;
        }

        public Page Page { get; }
        public Application Application => Page.Application;
        public Master Master { get; }
        public int ID { get; }
        public string Name { get; set; }
        public string NameU => Name;
        public string Text { get; set; } = "";
        public int CharCount => Text.Length;
        public Characters Characters => new Characters { CharCount = CharCount };
        public Master ContainingMaster => null;
        public int ContainingMasterID => -1;
        internal IEnumerable<Cell> GluedCells => cells.Values.Where(c => c.GluedTo != null);

        public Cell Cells(string localeSpecificCellName)
        {
            // Any name makes a new cell holding 0 here, where Visio raises an error for a cell
            // name the shape does not have.
            if (!cells.TryGetValue(localeSpecificCellName, out var cell))
                cells[localeSpecificCellName] = cell = new Cell(this);
            return cell;
        }

        /// <summary>Deletes this shape as a selection of one, so QueryCancelSelectionDelete is asked.</summary>
        public void Delete() => new Selection(this).Delete();
    }

    public class Characters
    {
        public int CharCount;
    }

    public class Cell
    {
        internal Cell(Shape shape) { Shape = shape; }

        public Shape Shape { get; }
        public double ResultIU { get; set; }
        /// <summary>The shape this cell's end is glued to, if any.</summary>
        public Shape GluedTo { get; private set; }

        /// <summary>
        /// Only the target cell's shape is recorded. Visio also moves this end onto the target and
        /// raises an error when the two cells cannot be glued.
        /// </summary>
        public void GlueTo(Cell CellObject) => GluedTo = CellObject.Shape;
    }

    public class Selection : IEnumerable
    {
        private readonly List<Shape> shapes;

        public Selection(params Shape[] shapes) { this.shapes = shapes.ToList(); }

        public int Count => shapes.Count;
        public IEnumerator GetEnumerator() => shapes.GetEnumerator();

        /// <summary>Deletes the shapes unless a QueryCancelSelectionDelete handler cancels.</summary>
        public void Delete()
        {
            if (shapes.Count == 0 || shapes[0].Application.OnQueryCancelSelectionDelete(this)) return;
            foreach (var shape in shapes) shape.Page.Shapes.Remove(shape);
            shapes.Clear();
        }
    }
}
