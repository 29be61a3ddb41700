/*
 * Provides a drop-down-list combo box that draws its own items, with an optional image from the
 * assigned ImageList followed by the item's text. Items are meant to be ImageComboBoxItem objects
 * holding text and an image index. OnDrawItem falls back to drawing plain text in its catch block
 * when an item is another type, the index is -1, or image drawing fails.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
    public class ImageComboBox : ComboBox
    {
        private ImageList _imgList;

        public ImageList ImageList
        {
            get
            {
                return _imgList;
            }
            set
            {
                _imgList = value;
            }
        }

        public ImageComboBox()
        {
            // OwnerDrawFixed makes the control call OnDrawItem for each item at one fixed height.
            this.DrawMode = DrawMode.OwnerDrawFixed;
            this.DropDownStyle = ComboBoxStyle.DropDownList;
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            e.DrawFocusRectangle();

            // A 1×1 size stands in when no ImageList is set; only its width is used, as the text
            // indent.
            Size imageSize = new Size(1, 1);

            if (this._imgList != null)
            {
                imageSize = this._imgList.ImageSize;
            }

            try
            {
                // A non-ImageComboBoxItem entry throws InvalidCastException here, and e.Index of
                // -1 throws from the Items indexer; both are handled by the catch below.
                ImageComboBoxItem item = (ImageComboBoxItem)this.Items[e.Index];

                if (item.ImageIndex > -1)
                {
                    // If ImageIndex is set but no ImageList is assigned, this throws and the catch
                    // redraws the item as plain text.
                    _imgList.Draw(e.Graphics, e.Bounds.Left, e.Bounds.Top, item.ImageIndex);
                    e.Graphics.DrawString(item.Text, e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left + imageSize.Width, e.Bounds.Top);
                }
                else
                {
                    e.Graphics.DrawString(item.Text, e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left, e.Bounds.Top);
                }

            }
            catch (Exception)
            {
                // Index -1 is the edit area with nothing selected, so the control's Text is drawn
                // instead.
                if (e.Index > -1)
                {
                    e.Graphics.DrawString(this.Items[e.Index].ToString(), e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left, e.Bounds.Top);
                }
                else
                {
                    e.Graphics.DrawString(this.Text, e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left, e.Bounds.Top);
                }
            }
            base.OnDrawItem(e);
        }

    }

    public class ImageComboBoxItem
    {
        private string _text;
        private int _imgIndex;

        public string Text
        {
            get
            {
                return _text;
            }
            set
            {
                _text = value;
            }
        }

        public int ImageIndex
        {
            get
            {
                return _imgIndex;
            }
            set
            {
                _imgIndex = value;
            }
        }

        public ImageComboBoxItem()
        {
            _text = string.Empty;
            _imgIndex = -1;
        }

        public ImageComboBoxItem(string text)
        {
            _text = text;
            _imgIndex = -1;
        }

        /// <summary>
        /// The index string must convert to an integer through Conversions.ToInteger, or the
        /// constructor throws.
        /// </summary>
        public ImageComboBoxItem(string text, string imgIndex)
        {
            _text = text;
            _imgIndex = Conversions.ToInteger(imgIndex);
        }

        /// <summary>
        /// Returning the text lets the fallback path in OnDrawItem and the base combo box show the
        /// same text.
        /// </summary>
        public override string ToString()
        {
            return _text;
        }
    }
}
