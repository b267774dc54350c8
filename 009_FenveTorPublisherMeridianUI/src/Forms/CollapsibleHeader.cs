/*
 * Draws a header strip with a clickable glyph that toggles a collapsed state and tells listeners
 * about it. A click on the picture box flips Collapsed. The setter then swaps the glyph image and
 * raises CollapsedChanged, but only when the value really changes. The title is kept in a hidden
 * label and drawn by hand in bold, to the right of the glyph, over a horizontal gradient that
 * fades into BackColor.
 */
#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using FenveTor.Publisher.MeridianUI.Properties;

#endregion

namespace FenveTor.Publisher.MeridianUI.Forms
{
	internal sealed class CollapsibleHeader : UserControl
	{
		private readonly Bitmap _expand;
		private readonly Bitmap _collapse;
		private bool _collapsed;
		private IContainer components;
		private PictureBox pboxCollapse;
		private Label lbTitle;

		public CollapsibleHeader()
		{
			InitializeComponent();

			// load static resources
			_expand = PublisherMeridianUIResources.ExpandPanel;
			// Both bitmaps are made transparent once here, so the glyph sits on the painted
			// gradient without a box around it.
			_expand.MakeTransparent();
			_collapse = PublisherMeridianUIResources.CollapsePanel;
			_collapse.MakeTransparent();

			// The label only stores the text for Title; the Paint handler draws it instead.
			lbTitle.Visible = false;
		}

		public bool Collapsed
		{
			get { return _collapsed; }
			set
			{
				var oldValue = _collapsed;
				_collapsed = value;
				// Setting the same value again neither refreshes the image nor raises
				// CollapsedChanged.
				if (oldValue != _collapsed) OnCollaspedChanged();
			}
		}

		public string Title
		{
			get { return lbTitle.Text; }
			set { lbTitle.Text = value; }
		}

		public event EventHandler<EventArgs> CollapsedChanged;


		private void RefreshLayout()
		{
			// A collapsed header shows the expand glyph and an expanded one shows the collapse
			// glyph.
			pboxCollapse.Image = Collapsed ? _expand : _collapse;
		}

		private void pboxCollapse_Click(object sender, EventArgs e)
		{
			Collapsed = !Collapsed;
		}

		/// <summary>
		/// The constructor sets no image, so the first glyph appears here on Load; _collapsed
		/// starts false, so that is the collapse glyph.
		/// </summary>
		private void GroupHeader_Load(object sender, EventArgs e)
		{
			RefreshLayout();
		}

		private void OnCollaspedChanged()
		{
			RefreshLayout();
			// Copying the handler to a local keeps the null check and the call on the same
			// delegate.
			var handler = CollapsedChanged;
			if (handler != null)
				handler(this, EventArgs.Empty);
		}

		private void CollapsibleHeader_Paint(object sender, PaintEventArgs e)
		{
			var lgb = new LinearGradientBrush(new Rectangle(0, 0, Width, Height), Color.FromArgb(219, 217, 200), BackColor, LinearGradientMode.Horizontal);
			e.Graphics.FillRectangle(lgb, new Rectangle(0, 0, Width, Height));

			//draw the title text
			var x = pboxCollapse.Location.X + pboxCollapse.Width;
			// With the glyph at X 4 and 13 wide, x is 17 and the text starts at 21.
			var titleRect = new RectangleF(x + 4, 0, Width - x, Height);
			var format = new StringFormat {Alignment = StringAlignment.Near, LineAlignment = StringAlignment.Center};
			e.Graphics.DrawString(Title, new Font(Font, FontStyle.Bold), new SolidBrush(ForeColor), titleRect, format);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.pboxCollapse = new PictureBox();
			this.lbTitle = new Label();
			((ISupportInitialize) this.pboxCollapse).BeginInit();
			this.SuspendLayout();
			// 
			// pboxCollapse
			// 
			this.pboxCollapse.Location = new Point(4, 4);
			this.pboxCollapse.Margin = new Padding(10, 3, 3, 3);
			this.pboxCollapse.Name = "pboxCollapse";
			this.pboxCollapse.Size = new Size(13, 13);
			this.pboxCollapse.TabIndex = 1;
			this.pboxCollapse.TabStop = false;
			this.pboxCollapse.Click += new EventHandler(this.pboxCollapse_Click);
			// 
			// lbTitle
			// 
			this.lbTitle.AutoSize = true;
			this.lbTitle.Font = new Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte) (204)));
			this.lbTitle.Location = new Point(23, 4);
			this.lbTitle.Name = "lbTitle";
			this.lbTitle.Size = new Size(60, 13);
			this.lbTitle.TabIndex = 2;
			this.lbTitle.Text = "<lbTitle>";
			// 
			// CollapsibleHeader
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.lbTitle);
			this.Controls.Add(this.pboxCollapse);
			this.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte) (204)));
			this.Name = "CollapsibleHeader";
			this.Size = new Size(166, 23);
			this.Load += new EventHandler(this.GroupHeader_Load);
			this.Paint += new PaintEventHandler(this.CollapsibleHeader_Paint);
			((ISupportInitialize) this.pboxCollapse).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
