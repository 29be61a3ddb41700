/*
 * Wraps one ST_FontScheme value and writes it out as an empty SpreadsheetML element carrying only
 * a val attribute. WriteAsRoot and Write share one sequence: open tag, child elements (always none
 * here), close tag. Only WriteAsRoot adds namespace declarations. The element prefix comes from
 * the caller's namespace map, looked up for the spreadsheetml main URI.
 */
using System;
using System.Collections.Generic;
using System.IO;
using OoxmlTypes = Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser;

namespace Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.spreadsheetml.x2006.main
{
    internal class CT_FontScheme : OoxmlComplexType
    {
        //Constructor
        public CT_FontScheme() : base()
        {
        }

        //Internal initialization methods
        protected override void InitAttributes()
        {
        }

        protected override void InitElements()
        {
        }

        protected override void InitCollections()
        {
        }

        //Accessors

        public ST_FontScheme Val_Attr
        {
            get { return _val_attr; }
            // InitAttributes sets no default, so a value that was never assigned stays at the
            // enum's zero value.
            set { _val_attr = (value); }
        }

        //Generic serializer
        public override void WriteAsRoot(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            // true asks WriteOpenTag to add an xmlns declaration for each entry in the map.
            WriteOpenTag(s, tagName, depth, namespaces, true);
            WriteElements(s, depth, namespaces);
            WriteCloseTag(s, tagName, depth, namespaces);
        }
        //Generic serializer
        public override void Write(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            WriteOpenTag(s, tagName, depth, namespaces, false);
            WriteElements(s, depth, namespaces);
            WriteCloseTag(s, tagName, depth, namespaces);
        }

        //Open tag T. If root then include namaspaces
        public override void WriteOpenTag(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces, bool root)
        {
            s.Write("<");

            WriteXmlPrefix(s, namespaces, "http://schemas.openxmlformats.org/spreadsheetml/2006/main");
            s.Write(tagName);
            WriteAttributes(s);
            if (root == true)
            {
                // For each URI key an empty prefix value writes xmlns="uri" and a non-empty one
                // writes xmlns:prefix="uri". The declarations follow the attributes inside the
                // same open tag.
                foreach (string uri in namespaces.Keys)
                {
                    s.Write(" xmlns");
                    if (namespaces[uri] != "")
                    {
                        s.Write(":");
                        s.Write(namespaces[uri]);
                    }
                    s.Write("=\"");
                    s.Write(uri);
                    s.Write("\"");
                }
            }

            // The open tag is closed with > rather than />, because WriteCloseTag always writes a
            // separate end tag.
            s.Write(">");
        }

        //Close tag T
        public override void WriteCloseTag(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            s.Write("</");
            WriteXmlPrefix(s, namespaces, "http://schemas.openxmlformats.org/spreadsheetml/2006/main");
            s.Write(tagName);
            s.Write(">");
        }

        //Write attributes accessor
        public override void WriteAttributes(System.IO.TextWriter s)
        {
			// The attribute is always emitted, including when it holds the zero value, and
			// WriteData turns the enum into text.
			s.Write(" val=\"");WriteData(s, _val_attr);s.Write("\"");
        }
        //Write elements accessor
        public override void WriteElements(System.IO.TextWriter s, int depth, Dictionary<string, String> namespaces)
        {
        }

        //Internal members
        private ST_FontScheme _val_attr;
    }
}
