// Stand-in for the TSLVDB type library's drawing element (see Drawing.cs): one spot group of the
// drawing, whose coordinates count, area, length, centre, extents and geometry problems come from
// the coordinates of its svg:polygon, svg:polyline and svg:path shapes, and which draws its
// outlines onto a device context.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;

namespace TSLVDB
{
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
        void Draw(IntPtr hDC, short x1, short y1, short x2, short y2);
    }

    public interface Element : IElement
    {
    }

    internal class ElementClass : Element
    {
        private readonly XmlElement m_Group;

        internal ElementClass(XmlElement group)
        {
            m_Group = group;
        }

        /// <summary>The element's number, from its id "vdbN".</summary>
        internal int Id
        {
            get { return int.Parse(m_Group.GetAttribute("id").Substring(3), CultureInfo.InvariantCulture); }
        }

        public int GetNoOfCoordsData()
        {
            return Rings().Sum(r => r.Points.Count);
        }

        public double GetArea()
        {
            return Rings().Where(r => r.Closed).Sum(r => Math.Abs(SignedArea(r.Points)));
        }

        public double GetLength()
        {
            double length = 0;
            foreach (Ring r in Rings())
            {
                int edges = r.Closed ? r.Points.Count : r.Points.Count - 1;
                for (int i = 0; i < edges; i++)
                {
                    PointD a = r.Points[i], b = r.Points[(i + 1) % r.Points.Count];
                    length += Math.Sqrt((b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y));
                }
            }
            return length;
        }

        public double XCentrum
        {
            get { return Centre().X; }
        }

        public double YCentrum
        {
            get { return Centre().Y; }
        }

        public double GetExtentXMin()
        {
            return Extents()[0];
        }

        public double GetExtentYMin()
        {
            return Extents()[1];
        }

        public double GetExtentXMax()
        {
            return Extents()[2];
        }

        public double GetExtentYMax()
        {
            return Extents()[3];
        }

        public void Draw(IntPtr hDC, short x1, short y1, short x2, short y2)
        {
            double[] e = Extents();
            using (Graphics g = Graphics.FromHdc(hDC))
                Paint(g, x1, y1, x2, y2, e[0], e[1], e[2], e[3]);
        }

        /// <summary>Draws the outlines, the world box xMin..yMax fitted into the device box x1..y2 about their centres.</summary>
        internal void Paint(Graphics g, short x1, short y1, short x2, short y2, double xMin, double yMin, double xMax, double yMax)
        {
            double scale = Math.Min(xMax > xMin ? (x2 - x1) / (xMax - xMin) : double.MaxValue,
                                    yMax > yMin ? (y2 - y1) / (yMax - yMin) : double.MaxValue);
            if (scale == double.MaxValue)
                scale = 1;
            foreach (Ring r in Rings().Where(r => r.Points.Count >= 2))
            {
                PointF[] points = r.Points.Select(p => new PointF((float)(0.5 * (x1 + x2) + (p.X - 0.5 * (xMin + xMax)) * scale),
                                                                  (float)(0.5 * (y1 + y2) + (p.Y - 0.5 * (yMin + yMax)) * scale))).ToArray();
                if (r.Closed)
                    g.DrawPolygon(Pens.Black, points);
                else
                    g.DrawLines(Pens.Black, points);
            }
        }

        /// <summary>The problem bits (DrawingClass.TooFewPoints, …) the element's coordinates show.</summary>
        internal int Problems()
        {
            List<Ring> rings = Rings();
            if (rings.Count == 0)
                return DrawingClass.TooFewPoints;
            int problems = 0;
            foreach (Ring r in rings)
            {
                List<PointD> points = Distinct(r);
                if (points.Count < r.Points.Count)
                    problems |= DrawingClass.DuplicatePoints;
                if (points.Count < (r.Closed ? 3 : 2))
                    problems |= DrawingClass.TooFewPoints;
                else if (r.Closed && IsFlat(points))
                    problems |= DrawingClass.ZeroAreaPolygon;
                else if (r.Closed && SelfIntersects(points))
                    problems |= DrawingClass.SelfIntersectingPolygon;
            }
            return problems;
        }

        /// <summary>Drops each point that repeats the one before it, and writes the shapes anew.</summary>
        internal void RemoveDuplicatePoints()
        {
            List<Ring> rings = Rings();
            foreach (IGrouping<XmlElement, Ring> shape in rings.GroupBy(r => r.Shape))
            {
                if (shape.Key.LocalName == "path")
                    shape.Key.SetAttribute("d", string.Join(" ", shape.Select(r => "M " + string.Join(" L ", Distinct(r).Select(Text)) + (r.Closed ? " Z" : ""))));
                else
                    shape.Key.SetAttribute("points", string.Join(" ", Distinct(shape.First()).Select(p => Text(p).Replace(' ', ','))));
            }
        }

        /// <summary>The element's point lists, read from its shapes; FormatException for coordinates that can't be read.</summary>
        internal List<Ring> Rings()
        {
            List<Ring> rings = new List<Ring>();
            foreach (XmlNode child in m_Group.ChildNodes)
            {
                XmlElement shape = child as XmlElement;
                if (shape == null || shape.NamespaceURI != DrawingClass.SvgNamespace)
                    continue;
                if (shape.LocalName == "polygon" || shape.LocalName == "polyline")
                {
                    string[] numbers = shape.GetAttribute("points").Split(new[] { ' ', ',', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
                    if (numbers.Length % 2 != 0)
                        throw new FormatException("The points of a " + shape.LocalName + " have an odd number of coordinates.");
                    Ring ring = new Ring(shape, shape.LocalName == "polygon");
                    for (int i = 0; i < numbers.Length; i += 2)
                        ring.Points.Add(new PointD(Number(numbers[i]), Number(numbers[i + 1])));
                    rings.Add(ring);
                }
                else if (shape.LocalName == "path")
                {
                    rings.AddRange(PathRings(shape));
                }
            }
            return rings;
        }

        /// <summary>The subpaths of a path of straight lines: M/m starts one, L/l goes on, Z/z closes it.</summary>
        private static List<Ring> PathRings(XmlElement shape)
        {
            List<Ring> rings = new List<Ring>();
            Ring ring = null;
            char command = ' ';
            PointD current = new PointD(0, 0);
            MatchCollection tokens = Regex.Matches(shape.GetAttribute("d"), @"[A-Za-z]|[-+]?(?:\d+\.?\d*|\.\d+)(?:[eE][-+]?\d+)?");
            for (int i = 0; i < tokens.Count; i++)
            {
                string token = tokens[i].Value;
                if (char.IsLetter(token[0]))
                {
                    command = token[0];
                    if (command == 'Z' || command == 'z')
                    {
                        if (ring != null)
                            ring.Closed = true;
                        ring = null;
                    }
                    else if ("MmLl".IndexOf(command) < 0)
                    {
                        throw new FormatException("The path command " + command + " is not supported.");
                    }
                    continue;
                }
                if ("MmLl".IndexOf(command) < 0 || i + 1 >= tokens.Count || char.IsLetter(tokens[i + 1].Value[0]))
                    throw new FormatException("The path has a coordinate without its pair or command.");
                double x = Number(token), y = Number(tokens[++i].Value);
                current = char.IsLower(command) ? new PointD(current.X + x, current.Y + y) : new PointD(x, y);
                if (command == 'M' || command == 'm' || ring == null)
                {
                    ring = new Ring(shape, false);
                    rings.Add(ring);
                    command = command == 'm' ? 'l' : command == 'M' ? 'L' : command;
                }
                ring.Points.Add(current);
            }
            return rings;
        }

        /// <summary>The ring's points without those that repeat the one before (for a closed ring, also the first).</summary>
        private static List<PointD> Distinct(Ring r)
        {
            List<PointD> points = new List<PointD>();
            foreach (PointD p in r.Points)
            {
                if (points.Count == 0 || !points[points.Count - 1].Equals(p))
                    points.Add(p);
            }
            while (r.Closed && points.Count > 1 && points[points.Count - 1].Equals(points[0]))
                points.RemoveAt(points.Count - 1);
            return points;
        }

        private static double SignedArea(List<PointD> points)
        {
            double area = 0;
            for (int i = 0; i < points.Count; i++)
            {
                PointD a = points[i], b = points[(i + 1) % points.Count];
                area += a.X * b.Y - b.X * a.Y;
            }
            return 0.5 * area;
        }

        /// <summary>True when all the ring's points lie on one line (through the first point and the one farthest from it).</summary>
        private static bool IsFlat(List<PointD> points)
        {
            PointD a = points[0];
            PointD b = points.OrderByDescending(p => (p.X - a.X) * (p.X - a.X) + (p.Y - a.Y) * (p.Y - a.Y)).First();
            double size = (b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y);
            return points.All(p => Math.Abs(Cross(a, b, p)) <= 1e-9 * size);
        }

        /// <summary>True when two edges of the closed ring that don't follow each other meet.</summary>
        private static bool SelfIntersects(List<PointD> points)
        {
            int n = points.Count;
            for (int i = 0; i < n; i++)
            {
                for (int j = i + 2; j < n; j++)
                {
                    if (i == 0 && j == n - 1)
                        continue;
                    if (Meet(points[i], points[(i + 1) % n], points[j], points[(j + 1) % n]))
                        return true;
                }
            }
            return false;
        }

        private static bool Meet(PointD a, PointD b, PointD c, PointD d)
        {
            double o1 = Cross(a, b, c), o2 = Cross(a, b, d), o3 = Cross(c, d, a), o4 = Cross(c, d, b);
            if (o1 * o2 < 0 && o3 * o4 < 0)
                return true;
            return (o1 == 0 && Within(a, b, c)) || (o2 == 0 && Within(a, b, d)) || (o3 == 0 && Within(c, d, a)) || (o4 == 0 && Within(c, d, b));
        }

        private static double Cross(PointD a, PointD b, PointD c)
        {
            return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
        }

        /// <summary>True when p, on the line through a and b, lies between them.</summary>
        private static bool Within(PointD a, PointD b, PointD p)
        {
            return Math.Min(a.X, b.X) <= p.X && p.X <= Math.Max(a.X, b.X) && Math.Min(a.Y, b.Y) <= p.Y && p.Y <= Math.Max(a.Y, b.Y);
        }

        /// <summary>The area-weighted centre of the closed rings, or the mean of the points where they have no area.</summary>
        private PointD Centre()
        {
            double x = 0, y = 0, weight = 0;
            List<Ring> rings = Rings();
            foreach (Ring r in rings.Where(r => r.Closed))
            {
                double area = SignedArea(r.Points), cx = 0, cy = 0;
                if (area == 0)
                    continue;
                for (int i = 0; i < r.Points.Count; i++)
                {
                    PointD a = r.Points[i], b = r.Points[(i + 1) % r.Points.Count];
                    double f = a.X * b.Y - b.X * a.Y;
                    cx += (a.X + b.X) * f;
                    cy += (a.Y + b.Y) * f;
                }
                x += cx / (6 * area) * Math.Abs(area);
                y += cy / (6 * area) * Math.Abs(area);
                weight += Math.Abs(area);
            }
            if (weight > 0)
                return new PointD(x / weight, y / weight);
            List<PointD> all = rings.SelectMany(r => r.Points).ToList();
            return all.Count == 0 ? new PointD(0, 0) : new PointD(all.Average(p => p.X), all.Average(p => p.Y));
        }

        /// <summary>XMin, YMin, XMax, YMax of the element's points (all 0 for none).</summary>
        private double[] Extents()
        {
            List<PointD> all = Rings().SelectMany(r => r.Points).ToList();
            if (all.Count == 0)
                return new double[4];
            return new[] { all.Min(p => p.X), all.Min(p => p.Y), all.Max(p => p.X), all.Max(p => p.Y) };
        }

        private static double Number(string text)
        {
            return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        private static string Text(PointD p)
        {
            return p.X.ToString("R", CultureInfo.InvariantCulture) + " " + p.Y.ToString("R", CultureInfo.InvariantCulture);
        }
    }

    /// <summary>The points of one polygon, polyline or subpath of a shape.</summary>
    internal class Ring
    {
        internal readonly XmlElement Shape;
        internal readonly List<PointD> Points = new List<PointD>();
        internal bool Closed;

        internal Ring(XmlElement shape, bool closed)
        {
            Shape = shape;
            Closed = closed;
        }
    }

    internal struct PointD
    {
        internal readonly double X, Y;

        internal PointD(double x, double y)
        {
            X = x;
            Y = y;
        }
    }
}
