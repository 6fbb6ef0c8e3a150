// Stand-in for the automation object of the mechanical CAD host's frame-analysis add-in, as far as 025_REX
// calls it (late bound): CanExportData and ExportData. The export writes the document's frame to a text file
// of this stand-in's own format (described on FrameAnalysisAddIn.Write), for the analysis program to read.
using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace Inventor
{
    public class FrameAnalysisAddIn
    {
        /// <summary>The class id under which 025 looks the add-in up.</summary>
        public const string ClassIdString = "{4E7C0152-6140-419F-B677-0466F03F013D}";

        /// <summary>canExport is true when the document has a frame with at least one member.</summary>
        public void CanExportData(Document document, ref bool canExport)
        {
            canExport = document != null && document.Frame.Members.Count > 0;
        }

        /// <summary>Writes the document's frame to the file; throws when there is nothing to export.</summary>
        public void ExportData(Document document, string path)
        {
            bool canExport = false;
            CanExportData(document, ref canExport);
            if (!canExport)
                throw new InvalidOperationException("The document has no frame to export.");
            using (StreamWriter writer = new StreamWriter(path, false, new UTF8Encoding(false)))
            {
                Write(document.Frame, writer);
            }
        }

        /// <summary>
        /// One record a line, fields separated by ';', numbers in invariant culture:
        /// FRAME;1 — then MATERIAL;name;E;G;density — SECTION;name;area;Iy;Iz;J — NODE;number;x;y;z —
        /// MEMBER;number;startNode;endNode;section;material;rotation — SUPPORT;node;flags (six 0/1 for UX UY UZ RX RY RZ) —
        /// LOADCASE;name — NODALLOAD;case;node;FX;FY;FZ;MX;MY;MZ — MEMBERLOAD;case;member;qx;qy;qz.
        /// </summary>
        public static void Write(FrameModel frame, TextWriter writer)
        {
            writer.WriteLine("FRAME;1");
            foreach (FrameMaterial m in frame.Materials)
                writer.WriteLine(Line("MATERIAL", m.Name, m.YoungModulus, m.ShearModulus, m.Density));
            foreach (FrameSection s in frame.Sections)
                writer.WriteLine(Line("SECTION", s.Name, s.Area, s.InertiaY, s.InertiaZ, s.Torsion));
            foreach (FrameNode n in frame.Nodes)
                writer.WriteLine(Line("NODE", n.Number, n.X, n.Y, n.Z));
            foreach (FrameMember m in frame.Members)
                writer.WriteLine(Line("MEMBER", m.Number, m.StartNode, m.EndNode, m.Section, m.Material, m.Rotation));
            foreach (FrameSupport s in frame.Supports)
            {
                StringBuilder flags = new StringBuilder();
                foreach (bool f in s.Fixed)
                    flags.Append(f ? '1' : '0');
                writer.WriteLine(Line("SUPPORT", s.Node, flags.ToString()));
            }
            foreach (FrameLoadCase c in frame.LoadCases)
            {
                writer.WriteLine(Line("LOADCASE", c.Name));
                foreach (FrameNodalLoad l in c.NodalLoads)
                    writer.WriteLine(Line("NODALLOAD", c.Name, l.Node, l.Values[0], l.Values[1], l.Values[2], l.Values[3], l.Values[4], l.Values[5]));
                foreach (FrameMemberLoad l in c.MemberLoads)
                    writer.WriteLine(Line("MEMBERLOAD", c.Name, l.Member, l.Values[0], l.Values[1], l.Values[2]));
            }
        }

        private static string Line(string tag, params object[] fields)
        {
            StringBuilder sb = new StringBuilder(tag);
            foreach (object f in fields)
            {
                sb.Append(';');
                if (f is double)
                    sb.Append(((double)f).ToString("R", CultureInfo.InvariantCulture));
                else
                    sb.Append(Convert.ToString(f, CultureInfo.InvariantCulture).Replace(";", ","));
            }
            return sb.ToString();
        }
    }
}
