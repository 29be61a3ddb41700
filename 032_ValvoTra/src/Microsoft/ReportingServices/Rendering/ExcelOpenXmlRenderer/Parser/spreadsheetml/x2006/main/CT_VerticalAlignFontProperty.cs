/*
 * Wraps one ST_VerticalAlignRun value from the shared-types namespace and writes it out as an
 * empty SpreadsheetML element whose single attribute is val. Write and WriteAsRoot run the same
 * three steps: open tag, child elements (none exist), close tag. Only WriteAsRoot adds namespace
 * declarations. The value's type comes from another namespace, but the element is still prefixed
 * for the spreadsheetml main URI.
 */
using System;
using System.Collections.Generic;
using System.IO;
using OoxmlTypes = Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser;

namespace Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.spreadsheetml.x2006.main
{
    internal class CT_VerticalAlignFontProperty : OoxmlComplexType
    {
        //Constructor
        public CT_VerticalAlignFontProperty() : base()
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

        public Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.officeDocument.x2006.sharedTypes.ST_VerticalAlignRun Val_Attr
        {
            get { return _val_attr; }
            // InitAttributes sets no default, so if this is never assigned the field keeps the
            // enum's zero value, and that value is still written.
            set { _val_attr = (value); }
        }

        //Generic serializer
        public override void WriteAsRoot(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            // The true flag adds one xmlns declaration per map entry, so this form suits a
            // document root.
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

            // The prefix is resolved for the spreadsheetml main URI, not the shared-types
            // namespace the value type belongs to.
            WriteXmlPrefix(s, namespaces, "http://schemas.openxmlformats.org/spreadsheetml/2006/main");
            s.Write(tagName);
            WriteAttributes(s);
            if (root == true)
            {
                // The map is keyed by URI, with prefixes as values. An empty prefix writes
                // xmlns="uri" and a prefix p writes xmlns:p="uri", after the val attribute.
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

            // The tag is closed with > and not />, because WriteCloseTag always writes a matching
            // end tag.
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
			// val is emitted every time, and WriteData converts the enum to its text form.
			s.Write(" val=\"");WriteData(s, _val_attr);s.Write("\"");
        }
        //Write elements accessor
        public override void WriteElements(System.IO.TextWriter s, int depth, Dictionary<string, String> namespaces)
        {
        }

        //Internal members
        private Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.officeDocument.x2006.sharedTypes.ST_VerticalAlignRun _val_attr;
    }
}
