// Stand-in for the TSLVDB type library, the HyperDoc host's CAD drawing engine: drawings of
// spots (SVG groups of elements) loaded from MSXML nodes or drawing files, validated, drawn and
// exported back as SVG. Its behaviour comes with the spot validation job; CreateObject's
// "TSLVDB.ADrawing" makes a DrawingClass.
using System;
using System.Runtime.InteropServices;
using MSXML2;

namespace TSLVDB
{
    public interface IDrawing
    {
        void Create(string sName);
        /// <summary>The code of the drawing's units.</summary>
        short Units { get; set; }
        /// <summary>Loads the drawing from an svg:svg node; False when it isn't a valid drawing.</summary>
        bool LoadSVG(IXMLDOMNode svg);
        /// <summary>Appends the table of renumbered element ids (IdItem oldItem/newItem) to xeParent.</summary>
        object GetIdTable(IXMLDOMElement xeParent);
        /// <summary>Appends the drawing as SVG to xeParent.</summary>
        bool ExportSVG(IXMLDOMElement xeParent);
        string GetSVGErrorDescription();
        /// <summary>Saves the drawing to a drawing file.</summary>
        bool Save(string sFile);
        /// <summary>Loads the drawing from a drawing file.</summary>
        bool Load(string sFile);
        /// <summary>Checks the drawing for the problems the three masks select, fixes what it can,
        /// and puts a description of each problem into drwErrors.</summary>
        bool ValidateAndApply(int lMask1, int lMask2, int lMask3, IDrawing drwErrors);
        void RemoveElement(int lId);
        /// <summary>The element with that id, or null.</summary>
        Element FindElementById(int lId, int lFlags);
        /// <summary>Draws the part of the drawing within the world extents into the device box.</summary>
        void DrawView(int hDC, short x1, short y1, short x2, short y2, double dXMin, double dYMin, double dXMax, double dYMax);
    }

    [ComImport, Guid("4E9CBD4B-D4CA-4713-BDBB-AECC38253366"), CoClass(typeof(DrawingClass))]
    public interface Drawing : IDrawing
    {
    }

    public interface IElement
    {
        int GetNoOfCoordsData();
        double GetArea();
        double GetLength();
        double XCentrum { get; }
        double YCentrum { get; }
        double GetExtentXMin();
        double GetExtentYMin();
        double GetExtentXMax();
        double GetExtentYMax();
        /// <summary>Draws the element into the device box.</summary>
        void Draw(int hDC, short x1, short y1, short x2, short y2);
    }

    public interface Element : IElement
    {
    }

    [ProgId("TSLVDB.ADrawing")]
    public class DrawingClass : Drawing
    {
        public void Create(string sName)
        {
            throw new NotImplementedException();
        }

        public short Units
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }

        public bool LoadSVG(IXMLDOMNode svg)
        {
            throw new NotImplementedException();
        }

        public object GetIdTable(IXMLDOMElement xeParent)
        {
            throw new NotImplementedException();
        }

        public bool ExportSVG(IXMLDOMElement xeParent)
        {
            throw new NotImplementedException();
        }

        public string GetSVGErrorDescription()
        {
            throw new NotImplementedException();
        }

        public bool Save(string sFile)
        {
            throw new NotImplementedException();
        }

        public bool Load(string sFile)
        {
            throw new NotImplementedException();
        }

        public bool ValidateAndApply(int lMask1, int lMask2, int lMask3, IDrawing drwErrors)
        {
            throw new NotImplementedException();
        }

        public void RemoveElement(int lId)
        {
            throw new NotImplementedException();
        }

        public Element FindElementById(int lId, int lFlags)
        {
            throw new NotImplementedException();
        }

        public void DrawView(int hDC, short x1, short y1, short x2, short y2, double dXMin, double dYMin, double dXMax, double dYMax)
        {
            throw new NotImplementedException();
        }
    }
}
