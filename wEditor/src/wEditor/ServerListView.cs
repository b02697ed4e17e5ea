/*
 * A ListBox whose items paint themselves and which can start a move drag of an item. A mouse press
 * stores its position, and a later move with the left button held starts a drag once it passes the
 * system drag threshold over an item. Drawing casts each item to FTPListItem and hands the event
 * to its drawItem method.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using wEditor.Extended;

namespace wEditor
{
	public class ServerListView : ListBox
	{
		private Point mDownPos;

		/// <summary>
		/// Drag payload that pairs the originating list with the dragged item.
		/// </summary>
		private class DragObject
		{
			public ListBox source;
			public object item;
			public DragObject(ListBox box, object data) { source = box; item = data; }
		}

		System.ComponentModel.IContainer components = null;

		public ServerListView()
		{
			InitializeComponent();
			this.ItemHeight = 20;
			this.AllowDrop = true;
		}
		protected override void OnMouseDown(MouseEventArgs e)
		{
			this.mDownPos = e.Location;
			base.OnMouseDown(e);
		}
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (e.Button != MouseButtons.Left) return;
			int index = this.IndexFromPoint(e.Location);
			if (index < 0) return;
			// If DragSize is 4x4, moving 4 pixels along either axis from the press point starts
			// the drag.
			if (Math.Abs(e.X - this.mDownPos.X) >= SystemInformation.DragSize.Width ||
				Math.Abs(e.Y - this.mDownPos.Y) >= SystemInformation.DragSize.Height)
				this.DoDragDrop(new DragObject(this, this.Items[index]), DragDropEffects.Move);
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			this.SuspendLayout();
			try
			{
				// Skips drawing when the list is empty, so Items is never indexed with no entries.
				if (Items.Count > 0)
				{
					FTPListItem items = (FTPListItem)Items[e.Index];
					items.drawItem(e);
				}
			}
			catch (Exception)
			{
			}
			this.ResumeLayout(false);
		}


		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
	}
}
