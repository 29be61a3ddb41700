/*
 * Holds one string value and writes it out as an empty SpreadsheetML element whose only content is
 * a val attribute. Write and WriteAsRoot both emit an open tag, the child elements (there are
 * none) and a close tag. The only difference is that the root form also declares every namespace
 * in the supplied map. The element's prefix is looked up through WriteXmlPrefix for the
 * spreadsheetml main namespace URI.
 */
using System;
using System.Collections.Generic;
using System.IO;
using OoxmlTypes = Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser;

namespace Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.spreadsheetml.x2006.main
{
    internal class CT_FontName : OoxmlComplexType
    {
        //Constructor
        public CT_FontName() : base()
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

        public string Val_Attr
        {
            get { return _val_attr; }
            set { _val_attr = (value); }
        }

        //Generic serializer
        public override void WriteAsRoot(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            // Passing true makes the open tag declare all namespaces, so use this form when the
            // element starts a document.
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
                // Keys are namespace URIs and values are prefixes. An empty prefix gives a default
                // declaration, so {main URI: ""} writes xmlns="main URI", while prefix r writes
                // xmlns:r="main URI". These declarations come after the val attribute.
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

            // The tag is never self-closed. WriteCloseTag supplies the matching end tag even
            // though nothing is written between the two tags.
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
			// val is written every time, even if the property was never assigned. Formatting and
			// escaping of the value are left to WriteData.
			s.Write(" val=\"");WriteData(s, _val_attr);s.Write("\"");
        }
        //Write elements accessor
        public override void WriteElements(System.IO.TextWriter s, int depth, Dictionary<string, String> namespaces)
        {
        }

        //Internal members
        private string _val_attr;
    }
}
