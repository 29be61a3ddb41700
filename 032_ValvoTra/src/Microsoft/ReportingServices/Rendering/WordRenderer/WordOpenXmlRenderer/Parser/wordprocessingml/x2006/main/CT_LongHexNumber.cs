/*
 * Serializes four WordprocessingML elements that each carry a single value in a w:val attribute
 * and have no child elements: a string value, a 32-bit integer, a second string value and an ST_Jc
 * value. Each class keeps its value in one private field exposed through Val_Attr. Writing goes
 * through the OoxmlComplexType base: Write and WriteOpenTag pass the tag name and the fixed "w"
 * prefix to base helpers, while WriteAttributes and WriteCloseTag write text straight to the
 * TextWriter. Val_Attr should be set before writing, because WriteAttributes always emits w:val
 * whether or not a value was assigned. The Init overrides and WriteElements do nothing, so no
 * child content is produced.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;

namespace Microsoft.ReportingServices.Rendering.WordRenderer.WordOpenXmlRenderer.Parser.wordprocessingml.x2006.main
{
    #region CT_LongHexNumber
    internal class CT_LongHexNumber : OoxmlComplexType, IOoxmlComplexType
    {
        #region Private Members

        /// <summary>
        /// Holds the value as text and passes it to WriteData unchanged; nothing here checks that
        /// it is hexadecimal. It stays null until Val_Attr is set.
        /// </summary>
        private String _val_attr;

        #endregion

        #region Constructors

        public CT_LongHexNumber()
            : base()
        {
        }

        #endregion

        #region IOoxmlComplexType Members

        /// <summary>
        /// Nothing to initialise, since the only state is _val_attr, which is set through Val_Attr.
        /// </summary>
        protected override void InitAttributes()
        {
            return;
        }

        protected override void InitElements()
        {
            return;
        }

        protected override void InitCollections()
        {
            return;
        }

        public String Val_Attr
        {
            get
            {
                return this._val_attr;
            }
            set
            {
                this._val_attr = value;
            }
        }

        #region Write Methods

        /// <summary>
        /// Writes a self-closing tag by giving the base helper the "w" prefix; the caller supplies
        /// the tag name, so one type can serve several element names.
        /// </summary>
        public override void Write(System.IO.TextWriter s, String tagName)
        {
            WriteEmptyTag(s, tagName, @"w");
            return;
        }

        /// <summary>
        /// Calls the base overload with four arguments rather than itself, adding the "w" prefix
        /// and passing namespaces through as given.
        /// </summary>
        public override void WriteOpenTag(System.IO.TextWriter s, String tagName, System.Collections.Generic.Dictionary<string, string> namespaces)
        {
            WriteOpenTag(s, tagName, @"w", namespaces);
            return;
        }

        public override void WriteCloseTag(System.IO.TextWriter s, String tagName)
        {
            // The prefix is hard-coded and must match the "w" given to WriteOpenTag, or the
            // closing tag would not pair with the opening one; for tagName "jc" this writes
            // </w:jc>.
            s.Write(@"</w:");
            s.Write(tagName);
            s.Write(@">");
            return;
        }

        public override void WriteAttributes(System.IO.TextWriter s)
        {
            // Always emits w:val, even when the field was never assigned; whatever WriteData
            // writes for the value is placed between these two literal quote characters.
            s.Write(@" w:val=""");
            OoxmlComplexType.WriteData(s, this._val_attr);
            s.Write(@"""");
        }

        /// <summary>
        /// This type has no child elements, so nothing is written between the open and close tags.
        /// </summary>
        public override void WriteElements(System.IO.TextWriter s)
        {
            return;
        }
        #endregion

        #endregion
    }
    #endregion

    #region CT_DecimalNumber
    internal class CT_DecimalNumber : OoxmlComplexType, IOoxmlComplexType
    {
        #region Private Members

        /// <summary>
        /// Defaults to 0 when Val_Attr is never set, and that 0 is what WriteAttributes passes to
        /// WriteData.
        /// </summary>
        private Int32 _val_attr;

        #endregion

        #region Constructors

        public CT_DecimalNumber()
            : base()
        {
        }

        #endregion

        #region IOoxmlComplexType Members

        protected override void InitAttributes()
        {
            return;
        }

        protected override void InitElements()
        {
            return;
        }

        protected override void InitCollections()
        {
            return;
        }

        public Int32 Val_Attr
        {
            get
            {
                return this._val_attr;
            }
            set
            {
                this._val_attr = value;
            }
        }

        #region Write Methods

        public override void Write(System.IO.TextWriter s, String tagName)
        {
            WriteEmptyTag(s, tagName, @"w");
            return;
        }

        public override void WriteOpenTag(System.IO.TextWriter s, String tagName, System.Collections.Generic.Dictionary<string, string> namespaces)
        {
            WriteOpenTag(s, tagName, @"w", namespaces);
            return;
        }

        public override void WriteCloseTag(System.IO.TextWriter s, String tagName)
        {
            s.Write(@"</w:");
            s.Write(tagName);
            s.Write(@">");
            return;
        }

        public override void WriteAttributes(System.IO.TextWriter s)
        {
            s.Write(@" w:val=""");
            // The cast boxes the integer, so the call binds to the overload of WriteData that
            // takes an object.
            OoxmlComplexType.WriteData(s, (object)this._val_attr);
            s.Write(@"""");
        }

        public override void WriteElements(System.IO.TextWriter s)
        {
            return;
        }
        #endregion

        #endregion
    }
    #endregion

    #region CT_String
    internal class CT_String : OoxmlComplexType, IOoxmlComplexType
    {
        #region Private Members

        /// <summary>
        /// Same layout as CT_LongHexNumber: a single string value that is null until it is set.
        /// </summary>
        private String _val_attr;

        #endregion

        #region Constructors

        public CT_String()
            : base()
        {
        }

        #endregion

        #region IOoxmlComplexType Members

        protected override void InitAttributes()
        {
            return;
        }

        protected override void InitElements()
        {
            return;
        }

        protected override void InitCollections()
        {
            return;
        }

        public String Val_Attr
        {
            get
            {
                return this._val_attr;
            }
            set
            {
                this._val_attr = value;
            }
        }

        #region Write Methods

        public override void Write(System.IO.TextWriter s, String tagName)
        {
            WriteEmptyTag(s, tagName, @"w");
            return;
        }

        public override void WriteOpenTag(System.IO.TextWriter s, String tagName, System.Collections.Generic.Dictionary<string, string> namespaces)
        {
            WriteOpenTag(s, tagName, @"w", namespaces);
            return;
        }

        public override void WriteCloseTag(System.IO.TextWriter s, String tagName)
        {
            s.Write(@"</w:");
            s.Write(tagName);
            s.Write(@">");
            return;
        }

        /// <summary>
        /// Produces the same attribute output as CT_LongHexNumber; the element name supplied by the
        /// caller is the only thing that tells the two apart in the written XML.
        /// </summary>
        public override void WriteAttributes(System.IO.TextWriter s)
        {
            s.Write(@" w:val=""");
            OoxmlComplexType.WriteData(s, this._val_attr);
            s.Write(@"""");
        }

        public override void WriteElements(System.IO.TextWriter s)
        {
            return;
        }
        #endregion

        #endregion
    }
    #endregion

    #region CT_Jc
    internal class CT_Jc : OoxmlComplexType, IOoxmlComplexType
    {
        #region Private Members

        /// <summary>
        /// Holds the ST_Jc value; it is handed to WriteData as it is, so its text form is decided
        /// there.
        /// </summary>
        private ST_Jc _val_attr;

        #endregion

        #region Constructors

        public CT_Jc()
            : base()
        {
        }

        #endregion

        #region IOoxmlComplexType Members

        protected override void InitAttributes()
        {
            return;
        }

        protected override void InitElements()
        {
            return;
        }

        protected override void InitCollections()
        {
            return;
        }

        public ST_Jc Val_Attr
        {
            get
            {
                return this._val_attr;
            }
            set
            {
                this._val_attr = value;
            }
        }

        #region Write Methods

        public override void Write(System.IO.TextWriter s, String tagName)
        {
            WriteEmptyTag(s, tagName, @"w");
            return;
        }

        public override void WriteOpenTag(System.IO.TextWriter s, String tagName, System.Collections.Generic.Dictionary<string, string> namespaces)
        {
            WriteOpenTag(s, tagName, @"w", namespaces);
            return;
        }

        public override void WriteCloseTag(System.IO.TextWriter s, String tagName)
        {
            // Uses the same fixed w: prefix as the other three classes, so it matches the tag
            // written by WriteOpenTag.
            s.Write(@"</w:");
            s.Write(tagName);
            s.Write(@">");
            return;
        }

        public override void WriteAttributes(System.IO.TextWriter s)
        {
            s.Write(@" w:val=""");
            // Unlike CT_DecimalNumber there is no explicit cast here, so the WriteData overload
            // chosen depends on the type of ST_Jc.
            OoxmlComplexType.WriteData(s, this._val_attr);
            s.Write(@"""");
        }

        /// <summary>
        /// No child elements, so the open and close tags enclose nothing.
        /// </summary>
        public override void WriteElements(System.IO.TextWriter s)
        {
            return;
        }
        #endregion

        #endregion
    }
    #endregion
}
