/*
 * Wraps one document element and its editor. Sizes are read from the computed style and written by
 * appending CSS declarations to the inline style. Every write raises ElementPropertyChanged.
 * Subclasses change markup through ReplaceElement, which moves the wrapper onto the new element so
 * later calls act on it. Delete removes the element, either through the selection or through the
 * browser, and then raises DeleteElement.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace System.Windows.Forms
{
	public abstract class HtmlObject
	{
		protected HtmlEditor _editor;

		protected HtmlElement _element;

		internal HtmlObject(HtmlElement element, HtmlEditor editor)
		{
			_element = element;
			_editor = editor;
		}

		public HtmlElement Element
		{
			get { return _element; }
		}

		public HtmlEditor HtmlEditor
		{
			get { return _editor; }
		}

		public Size SizePx
		{
			get
			{
				return _element.ClientRectangle.Size;
			}
		}

		public SizeF Size
		{
			get
			{
				float width, height;
				try
				{
					string scss = GetComputedStyle("width") as string;
					// Takes the first run of digits and dots, so "12.5px" gives 12.5 and "auto"
					// gives 0. A null value makes Regex.Match throw, and a value with no digits
					// makes float.Parse throw; both fall back to the client rectangle in pixels.
					width = scss == "auto" ? 0f : float.Parse(System.Text.RegularExpressions.Regex.Match(scss, @"[\d\.]+").Value, System.Globalization.NumberFormatInfo.InvariantInfo);
				}
				catch
				{
					width = _element.ClientRectangle.Size.Width;
				}

				try
				{
					string scss = GetComputedStyle("height") as string;
					height = scss == "auto" ? 0f : float.Parse(System.Text.RegularExpressions.Regex.Match(scss, @"[\d\.]+").Value, System.Globalization.NumberFormatInfo.InvariantInfo);
				}
				catch
				{
					height = _element.ClientRectangle.Size.Height;
				}

				return new SizeF(width, height);
			}
			set
			{
				// The leading ";" ends any unterminated declaration already in Style. The appended
				// width and height then come after the earlier ones, and the later declarations
				// take effect.
				string style = ";";
				// The unit is read before writing, so new numbers keep the element's current unit;
				// 0 is written as auto.
				string unit = SizeUnit;
				style += string.Format("width:{0};", value.Width == 0f ? "auto" : value.Width.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + unit);
				style += string.Format("height:{0};", value.Height == 0f ? "auto" : value.Height.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + unit);
				_element.Style += style;

				OnElementPropertyChanged();
			}
		}

		public string SizeUnit
		{
			get
			{
				try
				{
					string[] scss = new string[] { GetComputedStyle("width") as string, GetComputedStyle("height") as string };
					foreach (string cs in scss)
					{
						// Removing the numbers leaves the unit: "12.5px" gives "px" and "auto"
						// stays "auto" and is skipped. For width auto and height "3em" the result
						// is "em"; with no unit on either, or on an exception, it is "px".
						string unit = System.Text.RegularExpressions.Regex.Replace(cs, @"[\d\.]+", string.Empty);
						unit = unit.ToLower().Trim();
						if (!string.IsNullOrEmpty(unit) && unit != "auto") return unit;
					}

					return "px";
				}
				catch
				{
					return "px";
				}
			}
			set
			{
				// Keeps the current numbers and only swaps the unit, so width 100 with value "%"
				// becomes "100%" without conversion; auto, which Size reads as 0, stays auto.
				SizeF size = this.Size;
				_element.Style += string.Format(";width:{0};height:{1}", size.Width == 0f ? "auto" : size.Width.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + value,
					size.Height == 0f ? "auto" : size.Height.ToString(System.Globalization.NumberFormatInfo.InvariantInfo) + value);

				OnElementPropertyChanged();
			}
		}

		#region events

		public event EventHandler DeleteElement;

		public event EventHandler ElementPropertyChanged;

		#endregion

		public virtual void Delete()
		{
			// When the element is the editor's active one, it is removed through the selection
			// path rather than directly.
			if (_editor.ActiveElement == _element)
				_editor.DeleteSelection();
			else
				_editor.WebBrowser.RemoveElement(_element);

			OnDeleteElement();
		}

		protected void OnDeleteElement()
		{
			if (DeleteElement != null)
				DeleteElement(this, EventArgs.Empty);
		}

		protected void OnElementPropertyChanged()
		{
			if (ElementPropertyChanged != null)
				ElementPropertyChanged(this, EventArgs.Empty);
		}

		public object GetComputedStyle(string name)
		{
			return this.HtmlEditor.WebBrowser.GetComputedStyle(_element, name);
		}

		protected void ReplaceElement(string newHtml)
		{
			// The scratch div is made in the element's own document, so the parsed markup belongs
			// to that document.
			HtmlElement tmp = _element.Document.CreateElement("div");
			tmp.InnerHtml = newHtml;
			// A single top-level node that is an element replaces the element by itself; several
			// nodes (text counts, as Children holds only elements), or none, keep the wrapping div.
			HtmlElement newElement = tmp.Children.Count == 1 && ((dynamic)tmp.DomElement).childNodes.length == 1 ? tmp.Children[0] : tmp;
			_editor.WebBrowser.ReplaceElement(_element, newElement);
			_element = newElement;

			OnElementPropertyChanged();
		}
	}
}
