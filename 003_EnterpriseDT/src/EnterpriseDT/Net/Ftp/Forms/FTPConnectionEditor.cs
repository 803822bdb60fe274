/*
 * Hosts a Windows Forms PropertyGrid that shows and edits an ExFTPConnection. The grid never shows
 * the connection directly: it shows a ConnectionWrapper that is given the connection together with
 * an FTPConnectionProperties value. Setting Connection at runtime moves five event subscriptions
 * from the old connection to the new one. Those handlers hand work back to the UI thread,
 * disabling the grid from Connecting until Closed. Refresh re-feeds the wrapper and reselects it,
 * and a context menu offers Reset for the selected row when its value differs from its
 * DefaultValueAttribute.
 */
using System;

using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using System.Drawing.Design;
using EnterpriseDT.Net.Ftp;
using FtpConnectionEditorSerializers;
using uXu0egSGiIscOKBZmZX;
using x22Q43F2Y2aqcYC8KMe;

namespace EnterpriseDT.Net.Ftp.Forms {
  /// <summary>
  /// Component that displays and edits the properties of an FTP connection.
  /// </summary>
  [DesignerSerializer(typeof(FtpConnectionEditorSerializer), typeof(CodeDomSerializer))]
  [ToolboxBitmap(typeof(FTPConnectionEditor))]
  [Obsolete("This component is no longer supported.")]
  [DefaultProperty("Connection")]
  public class FTPConnectionEditor : FTPControl {
    #region Fields

    /// <summary>
    /// Fills the control; its SelectedObject is either null or connectionWrapper, and Refresh uses
    /// that to tell whether a connection is currently shown.
    /// </summary>
    private PropertyGrid propGrid;
    private System.ComponentModel.Container components = null;

    /// <summary>
    /// Red banner docked at the top; its visibility is only changed in design mode, to flag that
    /// Connection is unset.
    /// </summary>
    private Label warningLabel;

    /// <summary>
    /// Handed to the wrapper with the connection; a fresh instance replaces it every time a
    /// non-null Connection is assigned, so a value set through Properties before that assignment
    /// does not survive it.
    /// </summary>
    private FTPConnectionProperties properties = null;

    /// <summary>
    /// Kept as a field so menu_Opening can set its Enabled state just before the menu appears.
    /// </summary>
    private ToolStripMenuItem resetToolStripMenuItem = null;    

    /// <summary>
    /// One wrapper instance is reused for every connection; it is the object the grid actually
    /// displays.
    /// </summary>
    private ConnectionWrapper connectionWrapper = new ConnectionWrapper();
    #endregion

    #region Constructor

    /// <summary>
    /// InitializeComponent must run first because the menu built below is attached to propGrid,
    /// which it creates.
    /// </summary>
    public FTPConnectionEditor() : base() {
      InitializeComponent();

      resetToolStripMenuItem = 
          new ToolStripMenuItem();
      resetToolStripMenuItem.Name = "resetToolStripMenuItem";
      resetToolStripMenuItem.Size = new Size(77, 22);
      resetToolStripMenuItem.Text = "Reset";
      resetToolStripMenuItem.Click += 
          new EventHandler(this.resetToolStripMenuItem_Click);

      // The menu is attached to the grid rather than to this control; the ContextMenuStrip
      // override further down forwards to the same grid property.
      ContextMenuStrip mnu = new ContextMenuStrip();
      mnu.Items.AddRange(new ToolStripItem[] { resetToolStripMenuItem });
      mnu.Name = "menu";
      mnu.RenderMode = ToolStripRenderMode.System;
      mnu.ShowImageMargin = false;
      mnu.Size = new Size(78, 26);
      // Opening recomputes Enabled each time, so Reset reflects whichever row is selected at that
      // moment.
      mnu.Opening +=
          new CancelEventHandler(this.menu_Opening);

      propGrid.ContextMenuStrip = mnu;
    }

    #endregion

    #region Destructor

    protected override void Dispose(bool disposing) {
      if (disposing) {
        if (components != null) {
          components.Dispose();
        }

        // Assigning null through the setter, not the base, unhooks the connection's events at
        // runtime, so the connection no longer calls back into this disposed control.
        if (Connection != null) {
          Connection = null;
        }
      }

      base.Dispose(disposing);
    }

    #endregion

    #region Component Designer generated code

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent() {
      this.propGrid = new System.Windows.Forms.PropertyGrid();
      this.warningLabel = new System.Windows.Forms.Label();
      this.SuspendLayout();
      // 
      // propGrid
      // 
      this.propGrid.CommandsVisibleIfAvailable = false;
      this.propGrid.Dock = System.Windows.Forms.DockStyle.Fill;
      this.propGrid.LargeButtons = false;
      this.propGrid.LineColor = System.Drawing.SystemColors.ScrollBar;
      this.propGrid.Location = new System.Drawing.Point(0, 0);
      this.propGrid.Name = "propGrid";
      this.propGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized;
      this.propGrid.Size = new System.Drawing.Size(216, 207);
      this.propGrid.TabIndex = 0;
      this.propGrid.Text = "propertyGrid1";
      this.propGrid.ToolbarVisible = false;
      this.propGrid.ViewBackColor = System.Drawing.SystemColors.Window;
      this.propGrid.ViewForeColor = System.Drawing.SystemColors.WindowText;
      // 
      // warningLabel
      // 
      this.warningLabel.Anchor = System.Windows.Forms.AnchorStyles.None;
      this.warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.warningLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.warningLabel.Dock = System.Windows.Forms.DockStyle.Top;
      this.warningLabel.ForeColor = System.Drawing.Color.Red;
      this.warningLabel.Location = new System.Drawing.Point(-4, -5);
      this.warningLabel.Name = "warningLabel";
      this.warningLabel.Size = new System.Drawing.Size(184, 23);
      this.warningLabel.TabIndex = 8;
      this.warningLabel.Text = "FTP Connection property not set";
      this.warningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
      this.warningLabel.Visible = false;
      // 
      // FTPConnectionEditor
      // 
      this.Controls.Add(this.propGrid);
      this.Controls.Add(this.warningLabel);
      this.Name = "FTPConnectionEditor";
      this.Size = new System.Drawing.Size(216, 207);
      this.Load += new EventHandler(this.FTPConnectionEditor_Load);
      this.ResumeLayout(false);

    }
    #endregion

    #region Related component

    /// <summary>
    /// The connection that this component edits.
    /// </summary>
    [Description("Currently select connection.")]
    [Category("Behavior")]
    [RefreshProperties(RefreshProperties.All)]
    public override ExFTPConnection Connection {
      get { 
        return base.Connection;
      }
      set {
        // Reassigning the same connection returns early, which avoids subscribing the handlers
        // twice and rebuilding the wrapper needlessly.
        if (base.Connection == value) {
          return;
        }

        // In design mode no events are wired and ParentControl is left alone, so the designer view
        // never reacts to connecting or closing.
        if (!DesignMode) {
          if (base.Connection != null) {
            // Each removal builds a new delegate for the same instance method, which still matches
            // the earlier subscription because delegates compare by target and method.
            base.Connection.Connecting -=
                new FTPConnectionEventHandler(
                Connection_Connecting);
            base.Connection.Connected -=
                new FTPConnectionEventHandler(
                Connection_Connected);
            base.Connection.Closed -=
                new FTPConnectionEventHandler(
                Connection_Closed);
            base.Connection.PropertiesLoaded -=
                new FTPLoadSaveEventHandler(
                Connection_PropertiesLoaded);
            base.Connection.PropertyChanged -=
                new PropertyChangedEventHandler(
                Connection_PropertyChanged);
          }

          if (value != null) {
            value.Connecting += 
                new FTPConnectionEventHandler(
                Connection_Connecting);
            value.Connected +=
                new FTPConnectionEventHandler(
                Connection_Connected);
            value.Closed +=
                new FTPConnectionEventHandler(
                Connection_Closed);
            value.PropertiesLoaded +=
                new FTPLoadSaveEventHandler(
                Connection_PropertiesLoaded);
            value.PropertyChanged +=
                new PropertyChangedEventHandler(
                Connection_PropertyChanged);

            value.ParentControl = this;
          }
        }

        // The base value is stored only after rewiring, so base.Connection above still referred to
        // the old connection while its handlers were removed.
        base.Connection = value;
      
        if (Connection != null) {
          // Any existing properties object is discarded here; to keep a custom selection, assign
          // Properties after Connection.
          this.properties = new FTPConnectionProperties();
          connectionWrapper.O5SSicfsxa(Connection, this.properties);
          propGrid.SelectedObject = connectionWrapper;
          Refresh();
        }
        else {
          // With no connection, IhaSyyyVTD is called on the wrapper and the grid is emptied, which
          // also makes Refresh skip its wrapper update.
          connectionWrapper.IhaSyyyVTD();
          propGrid.SelectedObject = null;
        }

        // At runtime the banner keeps the hidden state set by InitializeComponent.
        if (DesignMode) {
          warningLabel.Visible = (Connection == null);

          if (Connection == null) {
            // BringToFront keeps the label in front of the filled grid so it is not covered by it.
            warningLabel.BringToFront();
          }
          else {
            warningLabel.SendToBack();
          }
        }
      }
    }

    /// <summary>
    /// Relays the connection's PropertyChanged to this control's own event through the connection's
    /// InvokeDelegate, passing the event args as the single argument to NotifyEvent.
    /// </summary>
    void Connection_PropertyChanged(object sender, 
        PropertyChangedEventArgs e) {
      this.Connection.InvokeDelegate(true, true,
      new PropertyChangedInvoker(
      this.NotifyEvent), new object[] { e });
    }

    /// <summary>
    /// Matches NotifyEvent's signature so it can be handed to InvokeDelegate with an object[]
    /// argument list.
    /// </summary>
    delegate void PropertyChangedInvoker(PropertyChangedEventArgs e);

    /// <summary>
    /// Raises the PropertyChanged declared with new below, which hides the inherited member;
    /// subscribers receive this editor as sender, not the connection.
    /// </summary>
    void NotifyEvent(PropertyChangedEventArgs e) {
      if (this.PropertyChanged != null) {
        this.PropertyChanged(this, e);
      }
    }

    /// <summary>
    /// Reloaded settings are shown by rebuilding the grid through Refresh, reached via the
    /// connection's InvokeDelegate.
    /// </summary>
    void Connection_PropertiesLoaded(object sender, FTPLoadSaveEventArgs e) {
      Connection.InvokeDelegate(true, true,
          new MethodInvoker(RefreshLocal));
    }

    /// <summary>
    /// Parameterless wrapper so Refresh fits the MethodInvoker delegate.
    /// </summary>
    private void RefreshLocal() {
      Refresh();
    }
    #endregion

    #region Properties

    /// <summary>
    /// The properties to show in the FTPConnectionEditor component.
    /// </summary>
    [Description("Controls which properties are displayed.")]
    [Category("Behavior")]
    [DefaultValue(null)]
    [Editor(typeof(PropertiesEditor), typeof(UITypeEditor))]
    public FTPConnectionProperties Properties {
      get {
        return properties;
      }
      set {
        // With a connection, a null value becomes a fresh FTPConnectionProperties so the wrapper
        // is never handed null; reselecting the wrapper makes the following Refresh pass the new
        // value to it. Without a connection, the value is stored as given, even null, and the grid
        // is cleared.
        if (Connection != null) {
          if (value == null) {
            properties = new FTPConnectionProperties();
          }
          else {
            properties = value;
          }
          propGrid.SelectedObject = connectionWrapper;
          Refresh();
        }
        else {
          properties = value;
          connectionWrapper.IhaSyyyVTD();
          propGrid.SelectedObject = null;
        }
      }
    }

    /// <summary>
    /// Context menu to use within this component.
    /// </summary>
    public override ContextMenuStrip ContextMenuStrip {
      get { 
        // Forwards to the grid, so assigning a different menu here replaces the Reset menu built
        // in the constructor.
        return propGrid.ContextMenuStrip;
      }
      set { 
        propGrid.ContextMenuStrip = value;
      }
    }

    /// <summary>
    /// Whether or not to auto scroll.
    /// </summary>
    [Browsable(false)]
    public override bool AutoScroll {
      get { 
        return base.AutoScroll;
      }
      set { 
        base.AutoScroll = value;
      }
    }
    /// <summary>
    /// background color
    /// </summary>
    public override Color BackColor {
      get { 
        return base.BackColor;
      }
      // Both the grid and the control are set so the colour shows around the grid as well as in
      // it.
      set { 
        propGrid.BackColor = value;
        base.BackColor = value;
      }
    }

    /// <summary>
    /// background image
    /// </summary>
    [Browsable(false)]
    [EditorBrowsable(EditorBrowsableState.Never)]
    public override Image BackgroundImage {
      get { 
        return base.BackgroundImage;
      }
      set { 
        base.BackgroundImage = value;
      }
    }

    /// <summary>
    /// Control context menu default location.
    /// </summary>
    [DesignerSerializationVisibility(
         DesignerSerializationVisibility.Hidden)]
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    [Description(
         "Location at which the context menu will be displayed.")]
    [Category("Appearance")]
    [Browsable(false)]
    public Point ContextMenuDefaultLocation {
      get { 
        // Read-only passthrough; nothing is stored on this control.
        return propGrid.ContextMenuDefaultLocation;
      }
    }

    /// <summary>
    /// Foreground color
    /// </summary>
    [Browsable(false)]
    public override Color ForeColor {
      get { 
        return base.ForeColor;
      }
      set { 
        base.ForeColor = value;
      }
    }
    /// <summary>
    /// help background color
    /// </summary>
    [Category("Appearance")]
    [Description("Background color of the help pane.")]
    public Color HelpBackColor {
      get { 
        // This and the following appearance properties only forward to propGrid and keep no state
        // of their own.
        return propGrid.HelpBackColor;
      }
      set { 
        propGrid.HelpBackColor = value;
      }
    }

    /// <summary>
    /// help foreground color
    /// </summary>
    [Category("Appearance")]
    [Description("Foreground color of the help pane.")]
    public Color HelpForeColor {
      get { 
        return propGrid.HelpForeColor;
      }
      set { 
        propGrid.HelpForeColor = value;
      }
    }

    /// <summary>
    /// Flag for showing helpbox
    /// </summary>
    [Category("Appearance")]
    [DefaultValue(true)]
    [Description("Determines whether or not the help pane is visible.")]
    [Localizable(true)]
    public virtual bool HelpVisible {
      get { 
        return propGrid.HelpVisible;
      }
      set { 
        propGrid.HelpVisible = value;
      }
    }

    /// <summary>
    /// Line color
    /// </summary>
    [Category("Appearance")]
    [Description("Color of lines used within editor.")]
    public Color LineColor {
      get { 
        return propGrid.LineColor;
      }
      set { 
        propGrid.LineColor = value;
      }
    }

    /// <summary>
    /// Whether or not to sort
    /// </summary>
    [Category("Appearance")]
    [DefaultValue(typeof(PropertySort), "Categorized")]
    [Description("Method by which properties are sorted.")]
    public PropertySort PropertySort {
      // The Categorized default matches the value set in InitializeComponent, so the designer
      // serializes it only when changed.
      get { 
        return propGrid.PropertySort;
      }
      set { 
        propGrid.PropertySort = value;
      }
    }

    /// <summary>
    /// Currently selected item.
    /// </summary>
    [Browsable(false)]
    [EditorBrowsable(EditorBrowsableState.Advanced)]
    [DesignerSerializationVisibility(
         DesignerSerializationVisibility.Hidden)]
    public GridItem SelectedGridItem {
      get { 
        // The context menu handlers read this to find the row to reset.
        return propGrid.SelectedGridItem;
      }
      set { 
        propGrid.SelectedGridItem = value;
      }
    }

    /// <summary>
    /// Whether or not to show toolbar
    /// </summary>
    [Category("Appearance")]
    [DefaultValue(false)]
    [Description("Determines whether or not the toolbar is visible.")]
    public virtual bool ToolbarVisible {
      // The false default matches InitializeComponent's setting.
      get { 
        return propGrid.ToolbarVisible;
      }
      set { 
        propGrid.ToolbarVisible = value;
      }
    }

    /// <summary>
    /// View background color
    /// </summary>
    [Category("Appearance")]
    [Description("Background color of the property display area.")]
    public Color ViewBackColor {
      get { 
        return propGrid.ViewBackColor;
      }
      set { 
        propGrid.ViewBackColor = value;
      }
    }

    /// <summary>
    /// View foreground color
    /// </summary>
    [Category("Appearance")]
    [Description("Foreground color of the property display area.")]
    public Color ViewForeColor {
      get { 
        return propGrid.ViewForeColor;
      }
      set { 
        propGrid.ViewForeColor = value;
      }
    }
    #endregion

    #region Events

    /// <summary>
    /// Occurs when a property is changed.
    /// </summary>
    [Category("Property Changed")]
    [Description("Occurs when a property is changed.")]
    public new event PropertyChangedEventHandler PropertyChanged;
    #endregion

    #region Event handlers

    private void Connection_Connecting(object sender, FTPConnectionEventArgs e) {
      // Connection events may be raised off the UI thread; BeginInvoke posts the grid update to
      // this control's thread without making the connection wait.
      BeginInvoke(new MethodInvoker(Connection_Connecting_Handle));
    }

    private void Connection_Closed(object sender, FTPConnectionEventArgs e) {
      BeginInvoke(new MethodInvoker(Connection_Closed_Handle));
    }

    private void Connection_Connected(object sender, FTPConnectionEventArgs e) {
      BeginInvoke(new MethodInvoker(Connection_Connected_Handle));
    }
    #endregion

    #region Methods

    private void FTPConnectionEditor_Load(object sender, EventArgs e) {
      // In design mode with no connection, the first ExFTPConnection in the hosting container is
      // adopted, which also hides the banner through the Connection setter.
      if (DesignMode) {
        warningLabel.Visible = (Connection == null);
        if (Container != null && Connection == null) {
          foreach (object o in Container.Components) {
            if (o is ExFTPConnection) {
              Connection = (ExFTPConnection)o;
              break;
            }
          }
        }
      }

      // Refresh runs even without a connection; it then only redraws the control.
      Refresh();
      // set splitter here so we are aware of the property grid width
      // AFTER the first refresh has been performed                        
      MoveSplitterTo(130);
    }

    private void menu_Opening(object sender, CancelEventArgs e) {
      // Reset is enabled only when the descriptor allows a reset and the current value differs
      // from its DefaultValueAttribute: with default 0 and current 5, Equals is false so Reset is
      // enabled; with current 0 it is disabled. If the property has no DefaultValueAttribute, the
      // loop ends without touching Enabled, so it keeps the state from the previous opening.
      GridItem gi = 
          SelectedGridItem;
      if (gi != null && gi.PropertyDescriptor != null &&
          gi.PropertyDescriptor.CanResetValue(Connection)) {
        try {
          foreach (Attribute a in gi.PropertyDescriptor.Attributes) {
            if (a is DefaultValueAttribute) {
              object currentValue = 
                  gi.PropertyDescriptor.GetValue(this.Connection);
              object defaultValue = 
                  ((DefaultValueAttribute)a).Value;
              resetToolStripMenuItem.Enabled = 
                  !Equals(currentValue, defaultValue);
              break;
            }
          }
        }
        catch {
          // Any exception while reading the value disables Reset instead of letting the menu fail
          // to open.
          resetToolStripMenuItem.Enabled = false;
        }
      }
      else {
        resetToolStripMenuItem.Enabled = false;
      }
    }

    /// <summary>
    /// After the reset, the row is selected again so the grid shows the restored value.
    /// </summary>
    private void resetToolStripMenuItem_Click(object sender, EventArgs e) {
      GridItem gi = SelectedGridItem;
      if (gi == null || gi.PropertyDescriptor == null) {
        return;
      }
      PropertyDescriptor pd = gi.PropertyDescriptor;
      if (pd.CanResetValue(Connection)) {
        pd.ResetValue(Connection);
        gi.Select();
      }
    }

    /// <summary>
    /// Refreshes the display.
    /// </summary>
    public override void Refresh() {
      // Only when something is shown: the wrapper is re-fed with the current connection and
      // properties, then SelectedObject is cleared and set again so the grid rebuilds its rows
      // from the updated wrapper.
      if (propGrid.SelectedObject != null) {
        connectionWrapper.O5SSicfsxa(Connection, properties);
        propGrid.SelectedObject = null;
        propGrid.SelectedObject = connectionWrapper;
      }

      base.Refresh ();
    }

    /// <summary>
    /// Set the maximum number of lines that the
    /// DocComment control can display. Must be > 2.
    /// </summary>
    /// <param name="maxLines">The number of lines.</param>
    private void SetHelpMaximumLines(int maxLines){
      // Works by reflection on PropertyGrid's child controls. It looks for the first child whose
      // type is named DocComment, sets that child's Lines property, and sets the userSized field
      // on its base type to true. If no child has that name, nothing changes.
      Type propGridType = 
          propGrid.GetType();      
      
      PropertyInfo controlsProp = 
          propGridType.GetProperty("Controls");
      Control.ControlCollection controls = 
          (Control.ControlCollection)controlsProp.GetValue(propGrid, null);
      foreach(Control c in controls){
        Type t = c.GetType();                
        if(t.Name == "DocComment"){
          PropertyInfo linesProp = t.GetProperty("Lines");
          linesProp.SetValue(c, maxLines, null);
          FieldInfo userSizedField = t.BaseType.GetField(
              "userSized", BindingFlags.NonPublic | BindingFlags.Instance);
          userSizedField.SetValue(c, true);
          break;
        }
      }
    }

    /// <summary>
    /// Move the property grid splitter to the specified location
    /// </summary>
    /// <param name="location">x-coordinate to move the splitter to</param>
    /// <remarks>Uses reflection so is quite naughty</remarks>
    private void MoveSplitterTo(int location) {
      // Looks for the child control whose type is named PropertyGridView and calls its non-public,
      // declared-only MoveSplitterTo with the coordinate. For example, Load passes 130, which
      // places the splitter at x = 130 within that view.
      Type propGridType = propGrid.GetType();

      // traverse each child control of propGrid
      // to find the PropertyGridView child control
      PropertyInfo controlsProp =
          propGridType.GetProperty("Controls");
      Control.ControlCollection controls = 
          (Control.ControlCollection)controlsProp.GetValue(propGrid, null);
      foreach (Control c in controls) {
        Type t = c.GetType();
        if (t.Name == "PropertyGridView") {
          // found it, call the MoveSplitterTo method
          MethodInfo mi = 
              t.GetMethod("MoveSplitterTo", 
              BindingFlags.NonPublic | BindingFlags.Instance 
              | BindingFlags.DeclaredOnly);          

          PropertyInfo width = t.GetProperty("Width");          
          // If the non-public method is not found, mi is null and this call throws a
          // NullReferenceException.
          mi.Invoke(c, new object[]{location});
          break;
        }
      }
    }

    /// <summary>
    /// Links the given FTPComponent to this component
    /// </summary>
    /// <param name="component">Component to link</param>
    public override void LinkComponent(IFTPComponent component) {
      // Only ExFTPConnection components are linked, and they go through the Connection setter; any
      // other component is ignored.
      if (component is EnterpriseDT.Net.Ftp.ExFTPConnection) {
        this.Connection = (ExFTPConnection)component;
      }
    }

    #region Event handling
    private void Connection_Connecting_Handle() {
      // The grid is disabled while a connection is being made, so its settings cannot be edited
      // midway.
      propGrid.Enabled = false;
    }

    private void Connection_Closed_Handle() {
      propGrid.Enabled = true;
    }

    private void Connection_Connected_Handle() {
      // By the time this posted call runs the connection may already have changed state, so
      // IsConnected is read now rather than assumed to be true.
      propGrid.Enabled = !Connection.IsConnected;
    }
    #endregion
    #endregion
  }
}
