/*
 * Wraps one ST_UnderlineValues value and writes it out as an empty SpreadsheetML element. The val
 * attribute is left out whenever the value equals the default set in InitAttributes. WriteAsRoot
 * and Write both produce an open tag, the child elements (always none here) and a close tag. Only
 * the root form adds namespace declarations from the caller's URI-to-prefix map.
 */
using System;
using System.Collections.Generic;
using System.IO;
using OoxmlTypes = Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser;

namespace Microsoft.ReportingServices.Rendering.ExcelOpenXmlRenderer.Parser.spreadsheetml.x2006.main
{
    internal class CT_UnderlineProperty : OoxmlComplexType
    {
        //Constructor
        public CT_UnderlineProperty() : base()
        {
        }

        //Internal initialization methods
        protected override void InitAttributes()
        {
 			// single is the default, and WriteAttributes relies on it: a value equal to single is
 			// dropped from the output, so the element reads as single by omission.
 			_val_attr =  ST_UnderlineValues.single;
       }

        protected override void InitElements()
        {
        }

        protected override void InitCollections()
        {
        }

        //Accessors

        public ST_UnderlineValues Val_Attr
        {
            get { return _val_attr; }
            set { _val_attr = (value); }
        }

        //Generic serializer
        public override void WriteAsRoot(System.IO.TextWriter s, string tagName, int depth, Dictionary<string, String> namespaces)
        {
            // The root form differs from Write only in the true flag, which adds the xmlns
            // declarations.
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
                // Each map key is a URI. An empty prefix writes xmlns="uri" and a prefix p writes
                // xmlns:p="uri", placed after any val attribute.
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

            // No self-closing form is used. The end tag always comes from WriteCloseTag.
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
			// Example: if the value is single, the open tag is just the prefix and tag name. Any
			// other value adds val="…" as formatted by WriteData. Changing the default in
			// InitAttributes without changing this comparison would let a non-default value go
			// unwritten.
			if (_val_attr != ST_UnderlineValues.single)
			{
				s.Write(" val=\"");WriteData(s, _val_attr);s.Write("\"");
			}
       }

        //Write elements accessor
        public override void WriteElements(System.IO.TextWriter s, int depth, Dictionary<string, String> namespaces)
        {
        }

        //Internal members
        private ST_UnderlineValues _val_attr;
    }
}
