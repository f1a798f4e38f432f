/*
 * A TabControl whose pages can also be chosen from buttons in two stacked strips. Outside the
 * designer, when the handle is created it moves itself into a three-row TableLayoutPanel, with the
 * toolbar in the top row, itself in the middle row and the sideBar in the bottom row. The buttons
 * list mirrors TabPages in order, and each button's Tag holds its page index. ActivateButton
 * splits the buttons between the two strips around the chosen page and sizes the outer rows to fit
 * them. Adding or removing a page, changing the selection or changing Style all lead back to
 * Update and ActivateButton.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace  Calrevo.Controls
{
	/// <summary>
	/// Represents a TabControl whose pages can also be selected from stacked button bars.
	/// </summary>
	[ToolboxBitmap(typeof(VSTabControl), "Resources.Outlook.bmp")]
	public class VSTabControl : TabControl
	{
		#region events
		// Type declarations
		public delegate void VSTabControlClickEventHandler(object sender, VSTabControlEventArgs e);

		/// <summary>
		/// Occurs when the user clicks a tab.
		/// </summary>
		public event VSTabControlClickEventHandler VSTabControlClick;
		#endregion

		/// <summary>
		/// One button per tab page, in page order. UpdateButton and tabControl_ControlRemoved shift
		/// the Tags so that each Tag stays equal to its list position.
		/// </summary>
		private List<ToolStripButton> buttons;
		private ToolStrip sideBar;
		private Padding padding;
		private int defaultTab;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// One separator per button. ActivateButton places the separator at a button's index in
		/// front of that button.
		/// </summary>
		private List<ToolStripSeparator> separators;
		/// <summary>
		/// The last Width and Height seen by DisplayRectangle; a change clears the cached area.
		/// </summary>
		private Size extent;
		private Rectangle area;

		/// <summary>
		/// Initializes a new instance of the VSTabControl class.
		/// </summary>
		public VSTabControl()
		{
			buttons = new List<ToolStripButton>();
			separators = new List<ToolStripSeparator>();
			extent = Size.Empty;
			area = Rectangle.Empty;
			padding = new Padding(0);
			this.InitializeComponent();
		}

		/// <summary>
		/// Inserts a new button for page at position i and returns i + 1 so that BuildButtons can
		/// chain the calls. Example: with Tags 0,1,2, inserting at 1 first bumps them to 0,2,3,
		/// then places the new Tag 1 between them.
		/// </summary>
		private int UpdateButton(TabPage page, int i)
		{
			ToolStripButton button;
			button = new ToolStripButton();
			button.CheckOnClick = false;
			button.Checked = false;
			button.CheckState = CheckState.Unchecked;
			button.ImageAlign = ContentAlignment.MiddleLeft;
			button.ImageScaling = ToolStripItemImageScaling.None;
			button.Text = page.Text;
			button.Padding = padding;
			button.Margin = padding;
			button.TextAlign = ContentAlignment.MiddleLeft;
			button.Click += new EventHandler(tabButton_Click);
			button.Tag = i;
			button.Overflow = ToolStripItemOverflow.Never;

			// An ImageIndex of -1 means the page has no image.
			if ((this.ImageList != null) && (page.ImageIndex != -1))
			{
				button.Image = this.ImageList.Images[page.ImageIndex];
			}

			int count = this.buttons.Count;
			int j;
			for (j = i; j < count; j++)
			{
				this.buttons[j].Tag = ((int)this.buttons[j].Tag) + 1;
			}

			this.buttons.Insert(i, button);
			this.separators.Add(new ToolStripSeparator());

			return ++i;
		}

		/// <summary>
		/// Rebuilds both lists from scratch, giving the pages Tags 0, 1, 2 and so on.
		/// </summary>
		private void BuildButtons()
		{
			int i;
			this.buttons.Clear();
			this.separators.Clear();
			i = 0;
			foreach (TabPage page in this.TabPages)
			{
				i = UpdateButton(page, i);
			}
		}

		/// <summary>
		/// At runtime in the stacked styles, reports the full control size, cached until Width or
		/// Height changes, instead of the base page area.
		/// </summary>
		public override Rectangle DisplayRectangle
		{
			get
			{
				if ((base.DesignMode == false) && (this.Style != VSTabControlStyle.TabControl))
				{
					if ((this.Width != this.extent.Width) || (this.Height != this.extent.Height))
					{
						this.extent.Width = this.Width;
						this.extent.Height = this.Height;
						this.area = Rectangle.Empty;
					}

					if (this.area == Rectangle.Empty)
					{
						this.area = new Rectangle(0, 0, this.Width, this.Height);
					}
					
					return area;
				}
				else
				{
					return base.DisplayRectangle;
				}
			}
		}

		/// <summary>
		/// Show the tab page with the given Index, and update the buttons accordingly.
		/// </summary>
		/// <param name="Index">The index of the tab page to show.</param>
		public void Update(int Index)
		{
			// Out-of-range indices are ignored, including any call made before CreateHandle has
			// built the buttons.
			if (Index < 0)
			{
				return;
			}
			
			if (Index >= this.buttons.Count)
			{
				return;
			}
			
			this.ActivateButton(this.buttons[Index]);
		}

		private void ActivateButton(ToolStripButton button)
		{
			if (button == null)
			{
				return;
			}

			// The chosen button is hidden while the strips are refilled and shown again at the
			// end.
			button.Visible = false;
			this.toolbar.Items.Clear();
			this.sideBar.Items.Clear();

			/* Start with the grip heights of the bottom and top bar */
			int bottomHeight = 0;
			if (this.sideBar.GripStyle == ToolStripGripStyle.Visible)
			{
				bottomHeight = this.sideBar.GripRectangle.Height + this.sideBar.GripMargin.Size.Height;
			}

			int topHeight = 0;
			if (this.toolbar.GripStyle == ToolStripGripStyle.Visible)
			{
				topHeight = this.toolbar.GripRectangle.Height + this.toolbar.GripMargin.Size.Height;
			}

			// In TabControl style both strips stay empty, so the outer rows only get grip heights,
			// which are zero while the grips are hidden.
			if (this.Style != VSTabControlStyle.TabControl)
			{
				bool sideBarEmpty = true;
				bool toolbarEmpty = true;
				int index = 0;

				/* Distribute the buttons over the top and bottom bar */
				foreach (ToolStripButton existingButton in this.buttons)
				{
					/* Clear checkbox flag */
					existingButton.Checked = false;

					// Buttons up to and including the chosen one go to the top strip, later ones
					// to the bottom. Example: four pages with Tag 1 chosen puts 0 and 1 on top and
					// 2 and 3 below. Outlook style sends every button to the bottom strip.
					if (((int)existingButton.Tag > (int)button.Tag) || (this.Style == VSTabControlStyle.Outlook))
					{
						// A separator goes in only between two buttons in the same strip, never
						// before the first one.
						if (sideBarEmpty == false)
						{
							ToolStripSeparator separator = this.separators[index];
							this.sideBar.Items.Add(separator);
							bottomHeight += separator.Bounds.Height;
						}

						sideBarEmpty = false;
						this.sideBar.Items.Add(existingButton);
						bottomHeight += existingButton.Bounds.Height + existingButton.Padding.Size.Height;
					}
					else
					{
						if (toolbarEmpty == false)
						{
							ToolStripSeparator separator = this.separators[index];
							this.toolbar.Items.Add(separator);
							topHeight += separator.Bounds.Height;
						}

						toolbarEmpty = false;
						this.toolbar.Items.Add(existingButton);
						topHeight += existingButton.Bounds.Height + existingButton.Padding.Size.Height;
					}

					index++;
				}
			}

			// Rows 0 and 2 have absolute heights, so these sums set how tall the toolbar and
			// sideBar are.
			this.panel.RowStyles[0].Height = topHeight;
			this.panel.RowStyles[2].Height = bottomHeight;
			
			button.Visible = true;

			// Setting the base index can raise SelectedIndexChanged, whose handler calls Update
			// and so ActivateButton again with the same button.
			base.SelectedIndex = (int)button.Tag;
		}

		/// <summary>
		/// The page is switched first, then subscribers get the page index taken from the button's
		/// Tag.
		/// </summary>
		private void tabButton_Click(object sender, EventArgs e)
		{
			ToolStripButton button = sender as ToolStripButton;

			this.ActivateButton(button);
			
			if (VSTabControlClick != null)
			{
				this.VSTabControlClick(this, new VSTabControlEventArgs((int)button.Tag, button));
			}
		}

		/// <summary>
		/// Finds where the new page sits, inserts its button there, then redoes the layout for the
		/// current selection, or for page 0 if nothing is selected.
		/// </summary>
		private void tabControl_ControlAdded(object sender, ControlEventArgs e)
		{
			TabPage page = e.Control as TabPage;
			
			if (page == null)
			{
				return;
			}

			TabControl.TabPageCollection pages = this.TabPages;
			int count = pages.Count;

			for (int i = 0; i < count; ++i)
			{
				// was this the page that was added?
				if (page != pages[i])
				{
					continue;
				}
				UpdateButton(page, i);

				int index = base.SelectedIndex;
				index = (index == -1 ? 0 : index);
				this.Update(index);
				break;
			}
		}

		/// <summary>
		/// Removes the button and separator at the page's position and lowers later Tags by one.
		/// Removing the selected page falls back to page 0, and removing an earlier page moves the
		/// selection down by one. Example: with 3 selected, removing 1 gives 2.
		/// </summary>
		private void tabControl_ControlRemoved(object sender, ControlEventArgs e)
		{
			TabPage page = e.Control as TabPage;

			if (page == null)
			{
				return;
			}
			TabControl.TabPageCollection pages = this.TabPages;

			int count = pages.Count;

			for (int i = 0; i < count; ++i)
			{
				// was this the page that was removed?
				if (page != pages[i])
				{
					continue;
				}
				this.buttons.RemoveAt(i);

				int buttonCount = this.buttons.Count;
				for (int j = i; j < buttonCount; j++)
				{
					this.buttons[j].Tag = ((int)this.buttons[j].Tag) - 1;
				}

				this.separators.RemoveAt(i);

				int index = base.SelectedIndex;

				index = (index == -1 ? 0 : index);

				if (i == index)
				{
					index = 0;
				}
				else if (i < index)
				{
					index--;
				}

				Update(index);
				break;
			}
		}

		private void TabControl_SelectedIndexChanged(object sender, EventArgs e)
		{
			Update(base.SelectedIndex);
		}

		/// <summary>
		/// Outside the designer, the panel takes this control's place and child index in the
		/// parent. This control then moves into the panel's middle cell, and the panel inherits its
		/// Dock.
		/// </summary>
		protected override void CreateHandle()
		{
			base.CreateHandle();

			if (base.DesignMode != false)
				return;

			// Once the control is inside the panel, a later handle creation skips the reparenting.
			if (this.Parent == this.panel)
				return;

			Control.ControlCollection parentControls = this.Parent.Controls;

			for (int i = 0; i < parentControls.Count; i++)
			{
				if (this != parentControls[i])
				{
					continue;
				}

				parentControls.Add(this.panel);
				parentControls.SetChildIndex(this.panel, i);
				parentControls.Remove(this);

				this.panel.Controls.Add(this, 0, 1);
				break;
			}

			foreach (TabPage page in this.Controls)
			{
				page.Padding = padding;
				page.Margin = padding;
			}

			this.panel.Padding = padding;
			this.panel.Margin = padding;
			this.panel.Dock = this.Dock;

			this.Dock = DockStyle.Fill;

			this.BuildButtons();

			// A DefaultTab beyond the page count falls back to page 0.
			if (this.defaultTab >= this.buttons.Count)
			{
				this.defaultTab = 0;
			}

			if (this.buttons.Count > 0)
			{
				this.Update(this.defaultTab);
			}
		}
		
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			
			base.Dispose(disposing);
		}

		/// <summary>
		/// A change at runtime redoes the layout for the selected page, or for page 0 if nothing is
		/// selected.
		/// </summary>
		[DefaultValue(VSTabControlStyle.TabControl)]
		public VSTabControlStyle Style
		{
			get
			{
				return this.style;
			}
			set
			{
				VSTabControlStyle oldValue = this.style;
				this.style = value;

				if (oldValue != value)
				{
					if (this.DesignMode == false)
					{
						if (-1 != base.SelectedIndex)
						{
							this.Update(base.SelectedIndex);
						}
						else
						{
							this.Update(0);
						}
					}
				}
			}
		}

		/// <summary>
		/// Negative values throw. Values that are too large are accepted here and clamped in
		/// CreateHandle.
		/// </summary>
		[DefaultValue(0)]
		public int DefaultTab
		{
			get
			{
				return defaultTab;
			}
			set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException();
				}

				defaultTab = value;
			}
		}

		/// <summary>
		/// Builds the panel with rows of absolute 0, 100 percent and absolute 0 height, holding
		/// toolbar, free space and sideBar. It also hooks the add, remove and selection events that
		/// keep the buttons in sync.
		/// </summary>
		private void InitializeComponent()
		{
			this.panel = new TableLayoutPanel();
			this.sideBar = new ToolStrip();
			this.toolbar = new ToolStrip();
			
			this.panel.SuspendLayout();
			this.SuspendLayout();
			
			this.panel.ColumnCount = 1;
			this.panel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.panel.Controls.Add(this.sideBar, 0, 2);
			this.panel.Controls.Add(this.toolbar, 0, 0);
			this.panel.Dock = DockStyle.Fill;
			this.panel.Location = new Point(0, 0);
			this.panel.Name = "panel";
			this.panel.RowCount = 3;
			this.panel.RowStyles.Add(new RowStyle(SizeType.Absolute, 0F));
			this.panel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			this.panel.RowStyles.Add(new RowStyle(SizeType.Absolute, 0F));
			this.panel.Size = new Size(248, 281);
			this.panel.TabIndex = 0;

			this.sideBar.AutoSize = false;
			this.sideBar.CanOverflow = false;
			this.sideBar.Dock = DockStyle.Fill;
			this.sideBar.GripStyle = ToolStripGripStyle.Hidden;
			this.sideBar.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
			this.sideBar.Location = new Point(0, 281);
			this.sideBar.Name = "sideBar";
			this.sideBar.Size = new Size(248, 1);
			this.sideBar.TabIndex = 2;
			this.sideBar.Text = "sideBar";
			
			this.toolbar.AutoSize = false;
			this.toolbar.CanOverflow = false;
			this.toolbar.Dock = DockStyle.Fill;
			this.toolbar.GripStyle = ToolStripGripStyle.Hidden;
			this.toolbar.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
			this.toolbar.Location = new Point(0, 0);
			this.toolbar.Name = "toolBar";
			this.toolbar.RenderMode = ToolStripRenderMode.Professional;
			this.toolbar.Size = new Size(248, 1);
			this.toolbar.TabIndex = 1;
			this.toolbar.Text = "toolBar";

			this.ControlRemoved += new ControlEventHandler(tabControl_ControlRemoved);
			this.ControlAdded += new ControlEventHandler(tabControl_ControlAdded);
			this.SelectedIndexChanged += new System.EventHandler(this.TabControl_SelectedIndexChanged);
			
			this.panel.ResumeLayout(false);
			this.panel.PerformLayout();
			this.ResumeLayout(false);
		}

		private VSTabControlStyle style;
		/// <summary>
		/// Wraps this control at runtime, once CreateHandle has moved it into the middle row.
		/// </summary>
		private TableLayoutPanel panel;
		private ToolStrip toolbar;
	}
}
