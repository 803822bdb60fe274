/*
 * Shows a modal message box with a caption, message text, an icon from an embedded image list, up
 * to three buttons that each return a DialogResult, an optional expandable detail pane, and an
 * optional "Don't show this again" checkbox. Callers set the public properties and then call
 * ShowDialog. The Load handler reads them, so changes made after that point have no effect.
 * Suppression state is kept in MsgBox.ShowAgainTags as a comma-joined list of tags. It is queried
 * through MsgBox.ShouldShowAgain and rewritten when the checkbox changes the answer. When a tag is
 * suppressed, ShowDialog returns a fixed result and never displays the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using EnterpriseDT.Util.Debug;
namespace EnterpriseDT.Util
{
	public class MsgBoxForm : Form
	{
		/// <summary>
		/// Height of the split container, recorded by AdjustSize after the form has grown to fit
		/// the message. ToggleDetail puts the splitter back here so the message pane keeps that
		/// height whether the detail pane is open or closed.
		/// </summary>
		private int detailSplitterDistance;
		private MessageBoxButtons buttons;
		private MessageBoxIcon messageIcon;
		private MessageBoxDefaultButton defaultButton;
		private string message;
		private string caption;
		private string detail;
		private Exception exception;
		private string button1Text;
		private string button2Text;
		private string button3Text;
		private bool detailExpanded;
		private string showAgainTag;
		private IContainer components;
		private FlowLayoutPanel flowLayoutPanel1;
		private Button button2;
		private Button button1;
		private Button button3;
		private TextBox textBox1;
		private TextBox stackTrace;
		private Button details;
		private SplitContainer splitContainer1;
		private Panel panel1;
		private PictureBox iconPictureBox;
		private ImageList imageList1;
		private Panel panel2;
		private CheckBox dontShowAgain;
		private Panel panel3;

		private static Logger log = Logger.GetLogger("MsgBoxForm");

		/// <summary>
		/// Subtracts the detail pane's height before collapsing it, so the form first opens showing
		/// only the message and buttons.
		/// </summary>
		public MsgBoxForm()
		{
			InitializeComponent();
			this.SuspendLayout();
			this.Height = this.Height - splitContainer1.Panel2.Height;
			splitContainer1.Panel2Collapsed = true;
			this.ResumeLayout();
		}
		public string Message
		{
			get
			{
				return this.message;
			}
			set
			{
				this.message = value;
			}
		}
		public string Detail
		{
			get
			{
				return this.detail;
			}
			set
			{
				this.detail = value;
			}
		}
		public bool DetailExpanded
		{
			get
			{
				return this.detailExpanded;
			}
			set
			{
				this.detailExpanded = value;
			}
		}
		public bool DetailButtonVisible
		{
			get
			{
				return this.details.Visible;
			}
			set
			{
				this.details.Visible = value;
			}
		}
		public Exception Exception
		{
			get
			{
				return this.exception;
			}
			set
			{
				this.exception = value;
			}
		}
		public string Caption
		{
			get
			{
				return this.caption;
			}
			set
			{
				this.caption = value;
			}
		}
		public MessageBoxButtons Buttons
		{
			get
			{
				return this.buttons;
			}
			set
			{
				this.buttons = value;
			}
		}
		public string Button1Text
		{
			get
			{
				return this.button1Text;
			}
			set
			{
				this.button1Text = value;
			}
		}
		public string Button2Text
		{
			get
			{
				return this.button2Text;
			}
			set
			{
				this.button2Text = value;
			}
		}
		public string Button3Text
		{
			get
			{
				return this.button3Text;
			}
			set
			{
				this.button3Text = value;
			}
		}
		public MessageBoxIcon MessageIcon
		{
			get
			{
				return this.messageIcon;
			}
			set
			{
				this.messageIcon = value;
			}
		}
		public MessageBoxDefaultButton DefaultButton
		{
			get
			{
				return this.defaultButton;
			}
			set
			{
				this.defaultButton = value;
			}
		}
		/// <summary>
		/// Commas are rejected because tags are stored joined by commas, and a comma inside a tag
		/// would split it into two entries. A null tag hides the checkbox.
		/// </summary>
		public string ShowAgainTag
		{
			get
			{
				return this.showAgainTag;
			}
			set
			{
				if (value != null && value.Contains(","))
				{
					throw new ArgumentException("ShowAgainTag must not contain commas");
				}
				this.showAgainTag = value;
			}
		}
		/// <summary>
		/// The setter rewrites the stored list only when the answer actually changes, so a tag is
		/// never added twice. False appends the tag and true removes it. For example, with stored
		/// "a,b" and tag "c", setting false stores "a,b,c".
		/// </summary>
		private bool ShowAgain
		{
			get
			{
				return MsgBox.ShouldShowAgain(this.showAgainTag);
			}
			set
			{
				if (this.ShowAgain != value)
				{
					List<string> tags = new List<string>(MsgBox.ShowAgainTags.Split(new char[]
					{
						','
					}));
					if (!value)
					{
						tags.Add(this.showAgainTag);
					}
					else
					{
						tags.Remove(this.showAgainTag);
					}
					MsgBox.ShowAgainTags = CommaSeparatedList.ToString<string>(tags, ",");
				}
			}
		}
		/// <summary>
		/// With an exception, the text is the detail (if any) plus a blank line, then "TypeName:
		/// message", a newline and the stack trace. With no exception and no detail, the Details
		/// button is hidden and the pane stays empty.
		/// </summary>
		private void SetupDetail()
		{
			string text = null;
			if (this.exception != null)
			{
				text = string.Format("{3}{0}: {1}\n{2}", new object[]
				{
					this.exception.GetType().FullName,
					this.exception.Message,
					this.exception.StackTrace,
					(this.detail != null) ? (this.detail + "\n\n") : ""
				});
			}
			else
			{
				if (this.detail != null)
				{
					text = this.detail;
				}
			}
			this.details.Visible = (text != null);
			if (text != null)
			{
				// Stripping CR first and then expanding LF turns both "\n" and "\r\n" into a
				// single "\r\n", which a multiline TextBox needs in order to break lines.
				this.stackTrace.Text = text.Replace("\r", "").Replace("\n", "\r\n");
			}
		}
		private void SetupMessage()
		{
			this.Text = this.caption;
			// Message must be non-null here, or Replace throws. Zeroing the selection keeps the
			// read-only text from appearing highlighted.
			this.textBox1.Text = this.message.Replace("\r", "").Replace("\n", "\r\n");
			this.textBox1.SelectionStart = 0;
			this.textBox1.SelectionLength = 0;
		}
		/// <summary>
		/// Borrows the owner's form icon, or else the active form's icon. With neither, the title
		/// bar shows no icon.
		/// </summary>
		private void SetupFormIcon()
		{
			Form form = null;
			if (this.Owner != null && this.Owner != null)
			{
				form = this.Owner.FindForm();
			}
			else
			{
				form = Form.ActiveForm;
			}
			if (form != null)
			{
				this.Icon = form.Icon;
				return;
			}
			this.ShowIcon = false;
		}
		private void SetupMessageIcon()
		{
			// The image indexes match the keys set in InitializeComponent. Error and Stop share
			// Hand's value, and Warning and Information share Exclamation's and Asterisk's. Any
			// other value, such as None, leaves the picture empty.
			switch (this.MessageIcon)
			{
			case MessageBoxIcon.Hand:
				this.iconPictureBox.Image = this.imageList1.Images[1];
				break;
			case MessageBoxIcon.Question:
				this.iconPictureBox.Image = this.imageList1.Images[0];
				break;
			case MessageBoxIcon.Exclamation:
				this.iconPictureBox.Image = this.imageList1.Images[2];
				break;
			case MessageBoxIcon.Asterisk:
				this.iconPictureBox.Image = this.imageList1.Images[3];
				break;
			}
		}
		/// <summary>
		/// The order in each array decides which result button1, button2 and button3 return.
		/// </summary>
		private void SetupButtons()
		{
			switch (this.Buttons)
			{
			case MessageBoxButtons.AbortRetryIgnore:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.Abort,
					DialogResult.Retry,
					DialogResult.Ignore
				});
				break;
			case MessageBoxButtons.OK:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.OK
				});
				break;
			case MessageBoxButtons.OKCancel:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.OK,
					DialogResult.Cancel
				});
				break;
			case MessageBoxButtons.RetryCancel:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.Retry,
					DialogResult.Cancel
				});
				break;
			case MessageBoxButtons.YesNo:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.Yes,
					DialogResult.No
				});
				break;
			case MessageBoxButtons.YesNoCancel:
				this.SetButtons(new DialogResult[]
				{
					DialogResult.Yes,
					DialogResult.No,
					DialogResult.Cancel
				});
				break;
			}
		}
		/// <summary>
		/// Grows the form by the wrapped text's height minus the text box height plus 10, capped at
		/// 500. For example, text measuring 120 in a 50-high box gives 80, so the form grows by 80.
		/// The text is then measured again and the splitter moves down by that second amount. The
		/// final size becomes MinimumSize, which ToggleDetail treats as the collapsed size.
		/// </summary>
		private void AdjustSize()
		{
			Graphics graphics = this.CreateGraphics();
			SizeF sizeF = graphics.MeasureString(this.textBox1.Text, this.Font, this.textBox1.Width);
			int height = (int)sizeF.Height - this.textBox1.Height + 10;
			height = Math.Min(height, 500);
			if (height > 0)
			{
				this.Height += height;
				sizeF = graphics.MeasureString(this.textBox1.Text, this.Font, this.textBox1.Width);
				height = (int)sizeF.Height - this.textBox1.Height + 10;
				height = Math.Min(height, 500);
				splitContainer1.SplitterDistance += height;
			}
			this.detailSplitterDistance = this.splitContainer1.Height;
			base.MinimumSize = base.Size;
		}
		/// <summary>
		/// A button is shown when there is a result for it or a custom text was supplied. Custom
		/// text with no matching result gives that button DialogResult.None. The default button
		/// becomes AcceptButton, so Enter presses it.
		/// </summary>
		private void SetButtons(params DialogResult[] results)
		{
			this.button1.Text = ((this.button1Text == null) ? results[0].ToString() : this.button1Text);
			this.button1.Tag = results[0];
			if (this.defaultButton == MessageBoxDefaultButton.Button1)
			{
				base.AcceptButton = this.button1;
			}
			if (results.Length >= 2 || this.button2Text != null)
			{
				this.button2.Text = ((this.button2Text == null) ? results[1].ToString() : this.button2Text);
				this.button2.Tag = (results.Length >= 2) ? results[1] : DialogResult.None;
				if (this.defaultButton == MessageBoxDefaultButton.Button2)
				{
					base.AcceptButton = this.button2;
				}
			}
			else
			{
				this.button2.Visible = false;
			}
			if (results.Length >= 3 || this.button3Text != null)
			{
				this.button3.Text = ((this.button3Text == null) ? results[2].ToString() : this.button3Text);
				this.button3.Tag = (results.Length >= 3) ? results[2] : DialogResult.None;
				if (this.defaultButton == MessageBoxDefaultButton.Button3)
				{
					base.AcceptButton = this.button3;
				}
			}
			else
			{
				this.button3.Visible = false;
			}
			if (base.AcceptButton is Button)
			{
				((Button)base.AcceptButton).Focus();
			}
		}
		/// <summary>
		/// Hides Form.ShowDialog, so suppression applies only when the call is made through a
		/// MsgBoxForm reference. A suppressed RetryCancel box returns Retry, YesNo returns Yes,
		/// AbortRetryIgnore returns Abort, and any other setting returns OK.
		/// </summary>
		public new DialogResult ShowDialog(IWin32Window parent)
		{
			DialogResult result;
			if (!this.ShowAgain)
			{
				if (this.buttons == MessageBoxButtons.RetryCancel)
				{
					result = DialogResult.Retry;
					return result;
				}
				if (this.buttons == MessageBoxButtons.YesNo)
				{
					result = DialogResult.Yes;
					return result;
				}
				if (this.buttons == MessageBoxButtons.AbortRetryIgnore)
				{
					result = DialogResult.Abort;
					return result;
				}
				result = DialogResult.OK;
				return result;
			}
			else
			{
				DialogResult dialogResult = base.ShowDialog(parent);
				if (this.showAgainTag != null)
				{
					// The checkbox choice is saved only after the dialog closes, and only when a
					// tag is set.
					this.ShowAgain = !this.dontShowAgain.Checked;
				}
				result = dialogResult;
			}
			return result;
		}
		/// <summary>
		/// The order matters. SetupMessage must come before AdjustSize, which measures the text.
		/// AdjustSize must come before ToggleDetail, which relies on MinimumSize and
		/// detailSplitterDistance.
		/// </summary>
		private void MsgBoxForm_Load(object sender, EventArgs e)
		{
			this.SetupFormIcon();
			this.SetupMessageIcon();
			this.SetupMessage();
			this.AdjustSize();
			this.SetupButtons();
			this.SetupDetail();
			this.dontShowAgain.Visible = (this.showAgainTag != null);
			if (this.detailExpanded)
			{
				this.ToggleDetail();
			}
		}
		/// <summary>
		/// The Tag holds the DialogResult assigned by SetButtons. Setting DialogResult on a modal
		/// form ends ShowDialog with that value.
		/// </summary>
		private void button1_Click(object sender, EventArgs e)
		{
			base.DialogResult = (DialogResult)this.button1.Tag;
			base.Close();
		}
		private void button2_Click(object sender, EventArgs e)
		{
			base.DialogResult = (DialogResult)this.button2.Tag;
			base.Close();
		}
		private void button3_Click(object sender, EventArgs e)
		{
			base.DialogResult = (DialogResult)this.button3.Tag;
			base.Close();
		}
		private void details_Click(object sender, EventArgs e)
		{
			this.ToggleDetail();
		}
		/// <summary>
		/// Expanding sets the size to MinimumSize plus 200 in height, and restoring the splitter
		/// gives those extra 200 to the detail pane. Collapsing returns the form to MinimumSize.
		/// </summary>
		private void ToggleDetail()
		{
			if (this.splitContainer1.Panel2Collapsed)
			{
				base.Size = new Size(base.MinimumSize.Width, base.MinimumSize.Height + 200);
				this.splitContainer1.Panel2Collapsed = false;
				this.splitContainer1.SplitterDistance = this.detailSplitterDistance;
				return;
			}
			base.Size = base.MinimumSize;
			this.splitContainer1.Panel2Collapsed = true;
			this.splitContainer1.SplitterDistance = this.detailSplitterDistance;
		}
		/// <summary>
		/// components owns imageList1, so disposing it releases the icon images.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// The button panel flows right to left, so Details sits at the far right, then button3,
		/// button2 and button1, with the checkbox at the left. The image list indexes 0 to 3 must
		/// match the mapping in SetupMessageIcon.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new Container();
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(MsgBoxForm));
			this.flowLayoutPanel1 = new FlowLayoutPanel();
			this.details = new Button();
			this.button3 = new Button();
			this.button2 = new Button();
			this.button1 = new Button();
			this.dontShowAgain = new CheckBox();
			this.textBox1 = new TextBox();
			this.stackTrace = new TextBox();
			this.splitContainer1 = new SplitContainer();
			this.panel1 = new Panel();
			this.panel2 = new Panel();
			this.panel3 = new Panel();
			this.iconPictureBox = new PictureBox();
			this.imageList1 = new ImageList(this.components);
			this.flowLayoutPanel1.SuspendLayout();
			((ISupportInitialize)this.splitContainer1).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.panel1.SuspendLayout();
			this.panel3.SuspendLayout();
			((ISupportInitialize)this.iconPictureBox).BeginInit();
			base.SuspendLayout();
			this.flowLayoutPanel1.Controls.Add(this.details);
			this.flowLayoutPanel1.Controls.Add(this.button3);
			this.flowLayoutPanel1.Controls.Add(this.button2);
			this.flowLayoutPanel1.Controls.Add(this.button1);
			this.flowLayoutPanel1.Controls.Add(this.dontShowAgain);
			this.flowLayoutPanel1.Dock = DockStyle.Bottom;
			this.flowLayoutPanel1.FlowDirection = FlowDirection.RightToLeft;
			this.flowLayoutPanel1.Location = new Point(0, 50);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			this.flowLayoutPanel1.Size = new Size(542, 35);
			this.flowLayoutPanel1.TabIndex = 1;
			this.details.Location = new Point(452, 3);
			this.details.Name = "details";
			this.details.Size = new Size(87, 27);
			this.details.TabIndex = 3;
			this.details.Text = "Details";
			this.details.UseVisualStyleBackColor = true;
			this.details.Visible = false;
			this.details.Click += new EventHandler(this.details_Click);
			this.button3.Location = new Point(359, 3);
			this.button3.Name = "button3";
			this.button3.Size = new Size(87, 27);
			this.button3.TabIndex = 0;
			this.button3.Text = "button3";
			this.button3.UseVisualStyleBackColor = true;
			this.button3.Click += new EventHandler(this.button3_Click);
			this.button2.Location = new Point(266, 3);
			this.button2.Name = "button2";
			this.button2.Size = new Size(87, 27);
			this.button2.TabIndex = 1;
			this.button2.Text = "button2";
			this.button2.UseVisualStyleBackColor = true;
			this.button2.Click += new EventHandler(this.button2_Click);
			this.button1.Location = new Point(173, 3);
			this.button1.Name = "button1";
			this.button1.Size = new Size(87, 27);
			this.button1.TabIndex = 2;
			this.button1.Text = "button1";
			this.button1.UseVisualStyleBackColor = true;
			this.button1.Click += new EventHandler(this.button1_Click);
			this.dontShowAgain.Location = new Point(18, 3);
			this.dontShowAgain.Name = "dontShowAgain";
			this.dontShowAgain.Size = new Size(149, 27);
			this.dontShowAgain.TabIndex = 6;
			this.dontShowAgain.Text = "Don't show this again";
			this.dontShowAgain.UseVisualStyleBackColor = true;
			this.textBox1.BorderStyle = BorderStyle.None;
			this.textBox1.Dock = DockStyle.Fill;
			this.textBox1.Location = new Point(62, 0);
			this.textBox1.Multiline = true;
			this.textBox1.Name = "textBox1";
			this.textBox1.ReadOnly = true;
			this.textBox1.Size = new Size(480, 50);
			this.textBox1.TabIndex = 0;
			this.textBox1.TabStop = false;
			this.stackTrace.BackColor = SystemColors.ControlLight;
			this.stackTrace.Dock = DockStyle.Fill;
			this.stackTrace.Font = new Font("Consolas", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.stackTrace.Location = new Point(0, 0);
			this.stackTrace.Multiline = true;
			this.stackTrace.Name = "stackTrace";
			this.stackTrace.ReadOnly = true;
			this.stackTrace.ScrollBars = ScrollBars.Both;
			this.stackTrace.Size = new Size(542, 73);
			this.stackTrace.TabIndex = 2;
			this.stackTrace.WordWrap = false;
			this.splitContainer1.Dock = DockStyle.Fill;
			this.splitContainer1.IsSplitterFixed = true;
			this.splitContainer1.Location = new Point(9, 9);
			this.splitContainer1.Name = "splitContainer1";
			this.splitContainer1.Orientation = Orientation.Horizontal;
			this.splitContainer1.Panel1.Controls.Add(this.panel1);
			this.splitContainer1.Panel1.Controls.Add(this.flowLayoutPanel1);
			this.splitContainer1.Panel2.Controls.Add(this.stackTrace);
			this.splitContainer1.Size = new Size(542, 167);
			this.splitContainer1.SplitterDistance = 85;
			this.splitContainer1.SplitterWidth = 9;
			this.splitContainer1.TabIndex = 3;
			this.panel1.Controls.Add(this.textBox1);
			this.panel1.Controls.Add(this.panel2);
			this.panel1.Controls.Add(this.panel3);
			this.panel1.Dock = DockStyle.Fill;
			this.panel1.Location = new Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new Size(542, 50);
			this.panel1.TabIndex = 2;
			this.panel2.Dock = DockStyle.Left;
			this.panel2.Location = new Point(47, 0);
			this.panel2.Name = "panel2";
			this.panel2.Size = new Size(15, 50);
			this.panel2.TabIndex = 2;
			this.panel3.Controls.Add(this.iconPictureBox);
			this.panel3.Dock = DockStyle.Left;
			this.panel3.Location = new Point(0, 0);
			this.panel3.Name = "panel3";
			this.panel3.Size = new Size(47, 50);
			this.panel3.TabIndex = 3;
			this.iconPictureBox.Location = new Point(0, 0);
			this.iconPictureBox.Name = "iconPictureBox";
			this.iconPictureBox.Size = new Size(47, 51);
			this.iconPictureBox.SizeMode = PictureBoxSizeMode.CenterImage;
			this.iconPictureBox.TabIndex = 1;
			this.iconPictureBox.TabStop = false;
			this.imageList1.ImageStream = (ImageListStreamer)componentResourceManager.GetObject("imageList1.ImageStream");
			this.imageList1.TransparentColor = Color.FromArgb(231, 231, 214);
			this.imageList1.Images.SetKeyName(0, "question.gif");
			this.imageList1.Images.SetKeyName(1, "cross.gif");
			this.imageList1.Images.SetKeyName(2, "exclaim.gif");
			this.imageList1.Images.SetKeyName(3, "info.gif");
			base.AutoScaleDimensions = new SizeF(7f, 15f);
			base.AutoScaleMode = AutoScaleMode.Font;
			base.ClientSize = new Size(560, 185);
			base.Controls.Add(this.splitContainer1);
			this.Font = new Font("Segoe UI", 9f);
			this.MinimizeBox = false;
			base.Name = "MsgBoxForm";
			base.Padding = new System.Windows.Forms.Padding(9, 9, 9, 9);
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			base.StartPosition = FormStartPosition.CenterParent;
			base.Load += new EventHandler(this.MsgBoxForm_Load);
			this.flowLayoutPanel1.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.Panel2.PerformLayout();
			((ISupportInitialize)this.splitContainer1).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.panel3.ResumeLayout(false);
			((ISupportInitialize)this.iconPictureBox).EndInit();
			base.ResumeLayout(false);
		}
	}
}
