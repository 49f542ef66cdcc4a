/*
 * Lets the user pick a shapefile layer from the host map and choose, for each measurement, whether
 * it is written to an existing field, a new field or not at all; area and perimeter apply to
 * polygons and length to lines. The form owns the controls and the rules for enabling the update
 * button. clsUpdateMeasurements, built in init from the IMapWin handle, is handed the form itself
 * to fill the layer and field lists, show the matching group box and run the update. Every radio,
 * text and layer change ends in enableBtnUpdateMeasurements. As an ICallback, the form shows
 * progress and error reports and pumps the message loop so they paint during a long run.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using MapWindow.Interfaces;
using EvteRel.UpdateMeasurements.Classes;
using MapWinGIS;

namespace EvteRel.UpdateMeasurements.Forms
{
    /// <summary>
    /// Contains the forms level methods associated with the Update Measurements PlugIn and the ICallBack interface.
    /// </summary>
    public class frmUpdateMeasurements : Form, ICallback
    {
        //Globals

        #region Globals

        /// <summary>MapWin Interface</summary>
        private IMapWin _mapWin;

        //Reference to My Classes
        private clsUpdateMeasurements cls;

        #region Controls and other code generated stuff

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Shown only until a layer is chosen; the two attribute boxes are moved onto its location
        /// in init.
        /// </summary>
        public System.Windows.Forms.GroupBox grpBoxStart;
        /// <summary>
        /// Designed at x=263, which is outside the 263-pixel-wide client area, so it stays out of
        /// sight until init moves it onto grpBoxStart's spot.
        /// </summary>
        public System.Windows.Forms.GroupBox grpBoxAttributesPolygon;
        public System.Windows.Forms.GroupBox grpBoxAttributesPolyline;
        public System.Windows.Forms.GroupBox groupBox1;
        public System.Windows.Forms.Label label1;
        public System.Windows.Forms.ComboBox cboLayers;
        public System.Windows.Forms.Label lblLayerType;
        public System.Windows.Forms.Button btnUpdateMeasurements;
        public System.Windows.Forms.Button btnClose;
        public System.Windows.Forms.Label label2;
        public System.Windows.Forms.GroupBox grpBoxArea;
        public System.Windows.Forms.RadioButton radioAreaNone;
        public System.Windows.Forms.TextBox txtArea;
        public System.Windows.Forms.RadioButton radioAreaNew;
        public System.Windows.Forms.RadioButton radioAreaExisting;
        public System.Windows.Forms.ComboBox cboArea;
        public System.Windows.Forms.GroupBox grpBoxPerimeter;
        public System.Windows.Forms.RadioButton radioPerimeterNone;
        public System.Windows.Forms.TextBox txtPerimeter;
        public System.Windows.Forms.RadioButton radioPerimeterNew;
        public System.Windows.Forms.RadioButton radioPerimeterExisting;
        public System.Windows.Forms.ComboBox cboPerimeter;
        /// <summary>
        /// The bearing box is both disabled and hidden, and its controls have no event handlers, so
        /// it never affects the update button.
        /// </summary>
        public System.Windows.Forms.GroupBox groupBox3;
        public System.Windows.Forms.RadioButton radioBearingNone;
        public System.Windows.Forms.TextBox txtBearing;
        public System.Windows.Forms.RadioButton radioBearingNew;
        public System.Windows.Forms.RadioButton radioBearingExisting;
        public System.Windows.Forms.ComboBox cboBearing;
        public System.Windows.Forms.GroupBox grpBoxLength;
        public System.Windows.Forms.RadioButton radioLengthNone;
        public System.Windows.Forms.TextBox txtLength;
        public System.Windows.Forms.RadioButton radioLengthNew;
        public System.Windows.Forms.RadioButton radioLengthExisting;
        public System.Windows.Forms.ComboBox cboLength;
        private System.Windows.Forms.StatusStrip statusStrip1;
        /// <summary>
        /// Its TextChanged handler pumps the message loop, so every status message paints even
        /// while the UI thread is busy updating.
        /// </summary>
        public System.Windows.Forms.ToolStripStatusLabel StatusLabel;
        /// <summary>
        /// The designer leaves the default range of 0 to 100, and Progress assigns Percent straight
        /// to Value; a value outside that range makes the ProgressBar throw.
        /// </summary>
        public System.Windows.Forms.ProgressBar ProgBar;
        /// <summary>
        /// Each precision box allows 0 to 9 decimals and starts at 3.
        /// </summary>
        public NumericUpDown numPrecisionPerimeter;
        private ToolTip toolTip1;
        public NumericUpDown numPrecisionArea;
        public NumericUpDown numPrecisionLength;
        private Label label4;
        private Label label3;
        public ComboBox cboCalculatedUnits;
        public ComboBox cboShpUnits;
        public Label lblDebug;
        private ToolStripStatusLabel toolStripStatusLabel1;
        public TextBox txtTest;


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds toolTip1, which was created with this container, so disposing it
            // also releases the tooltip.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// In Code Layout for the Controls
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmUpdateMeasurements));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cboCalculatedUnits = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.cboShpUnits = new System.Windows.Forms.ComboBox();
            this.lblDebug = new System.Windows.Forms.Label();
            this.lblLayerType = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.cboLayers = new System.Windows.Forms.ComboBox();
            this.btnUpdateMeasurements = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.grpBoxStart = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.grpBoxAttributesPolygon = new System.Windows.Forms.GroupBox();
            this.grpBoxPerimeter = new System.Windows.Forms.GroupBox();
            this.numPrecisionPerimeter = new System.Windows.Forms.NumericUpDown();
            this.radioPerimeterNone = new System.Windows.Forms.RadioButton();
            this.txtPerimeter = new System.Windows.Forms.TextBox();
            this.radioPerimeterNew = new System.Windows.Forms.RadioButton();
            this.radioPerimeterExisting = new System.Windows.Forms.RadioButton();
            this.cboPerimeter = new System.Windows.Forms.ComboBox();
            this.grpBoxArea = new System.Windows.Forms.GroupBox();
            this.numPrecisionArea = new System.Windows.Forms.NumericUpDown();
            this.radioAreaNone = new System.Windows.Forms.RadioButton();
            this.txtArea = new System.Windows.Forms.TextBox();
            this.radioAreaNew = new System.Windows.Forms.RadioButton();
            this.radioAreaExisting = new System.Windows.Forms.RadioButton();
            this.cboArea = new System.Windows.Forms.ComboBox();
            this.grpBoxAttributesPolyline = new System.Windows.Forms.GroupBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.radioBearingNone = new System.Windows.Forms.RadioButton();
            this.txtBearing = new System.Windows.Forms.TextBox();
            this.radioBearingNew = new System.Windows.Forms.RadioButton();
            this.radioBearingExisting = new System.Windows.Forms.RadioButton();
            this.cboBearing = new System.Windows.Forms.ComboBox();
            this.grpBoxLength = new System.Windows.Forms.GroupBox();
            this.numPrecisionLength = new System.Windows.Forms.NumericUpDown();
            this.radioLengthNone = new System.Windows.Forms.RadioButton();
            this.txtLength = new System.Windows.Forms.TextBox();
            this.radioLengthNew = new System.Windows.Forms.RadioButton();
            this.radioLengthExisting = new System.Windows.Forms.RadioButton();
            this.cboLength = new System.Windows.Forms.ComboBox();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.StatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.ProgBar = new System.Windows.Forms.ProgressBar();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.txtTest = new System.Windows.Forms.TextBox();
            this.groupBox1.SuspendLayout();
            this.grpBoxStart.SuspendLayout();
            this.grpBoxAttributesPolygon.SuspendLayout();
            this.grpBoxPerimeter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionPerimeter)).BeginInit();
            this.grpBoxArea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionArea)).BeginInit();
            this.grpBoxAttributesPolyline.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.grpBoxLength.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionLength)).BeginInit();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cboCalculatedUnits);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.cboShpUnits);
            this.groupBox1.Controls.Add(this.lblDebug);
            this.groupBox1.Controls.Add(this.lblLayerType);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.cboLayers);
            this.groupBox1.Location = new System.Drawing.Point(12, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(238, 166);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Select a layer";
            // 
            // cboCalculatedUnits
            // 
            this.cboCalculatedUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCalculatedUnits.FormattingEnabled = true;
            this.cboCalculatedUnits.Location = new System.Drawing.Point(12, 131);
            this.cboCalculatedUnits.Name = "cboCalculatedUnits";
            this.cboCalculatedUnits.Size = new System.Drawing.Size(203, 21);
            this.cboCalculatedUnits.TabIndex = 8;
            this.cboCalculatedUnits.SelectedIndexChanged += new System.EventHandler(this.cboCalculatedUnits_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(14, 115);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(85, 13);
            this.label4.TabIndex = 7;
            this.label4.Text = "Calculated units:";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(9, 68);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(79, 13);
            this.label3.TabIndex = 6;
            this.label3.Text = "Shapefile units:";
            // 
            // cboShpUnits
            // 
            this.cboShpUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboShpUnits.FormattingEnabled = true;
            this.cboShpUnits.Items.AddRange(new object[] {
            "Centimeters",
            "DecimalDegrees",
            "Feet",
            "Inches",
            "Kilometers",
            "Meters",
            "Miles",
            "Millimeters",
            "Yards"});
            this.cboShpUnits.Location = new System.Drawing.Point(12, 86);
            this.cboShpUnits.Name = "cboShpUnits";
            this.cboShpUnits.Size = new System.Drawing.Size(202, 21);
            this.cboShpUnits.TabIndex = 5;
            this.cboShpUnits.SelectedIndexChanged += new System.EventHandler(this.cboShpUnits_SelectedIndexChanged);
            // 
            // lblDebug
            // 
            this.lblDebug.AutoSize = true;
            this.lblDebug.Location = new System.Drawing.Point(49, 16);
            this.lblDebug.Name = "lblDebug";
            this.lblDebug.Size = new System.Drawing.Size(39, 13);
            this.lblDebug.TabIndex = 4;
            this.lblDebug.Text = "Debug";
            this.lblDebug.Visible = false;
            // 
            // lblLayerType
            // 
            this.lblLayerType.AutoSize = true;
            this.lblLayerType.Location = new System.Drawing.Point(155, 16);
            this.lblLayerType.Name = "lblLayerType";
            this.lblLayerType.Size = new System.Drawing.Size(59, 13);
            this.lblLayerType.TabIndex = 3;
            this.lblLayerType.Tag = "Layertype: ";
            this.lblLayerType.Text = "Layertype: ";
            this.lblLayerType.Visible = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 26);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(74, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Select a layer:";
            // 
            // cboLayers
            // 
            this.cboLayers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLayers.FormattingEnabled = true;
            this.cboLayers.Location = new System.Drawing.Point(12, 44);
            this.cboLayers.Name = "cboLayers";
            this.cboLayers.Size = new System.Drawing.Size(203, 21);
            this.cboLayers.TabIndex = 1;
            this.toolTip1.SetToolTip(this.cboLayers, "Select a shapefile layer");
            this.cboLayers.SelectedIndexChanged += new System.EventHandler(this.cboLayer_SelectedIndexChanged);
            // 
            // btnUpdateMeasurements
            // 
            this.btnUpdateMeasurements.Location = new System.Drawing.Point(24, 405);
            this.btnUpdateMeasurements.Name = "btnUpdateMeasurements";
            this.btnUpdateMeasurements.Size = new System.Drawing.Size(148, 22);
            this.btnUpdateMeasurements.TabIndex = 3;
            this.btnUpdateMeasurements.Text = "&Update measurements";
            this.toolTip1.SetToolTip(this.btnUpdateMeasurements, "Update the selected measurements");
            this.btnUpdateMeasurements.UseVisualStyleBackColor = true;
            this.btnUpdateMeasurements.Click += new System.EventHandler(this.btnUpdateMeasurements_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(178, 405);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(56, 22);
            this.btnClose.TabIndex = 4;
            this.btnClose.Text = "&Close";
            this.toolTip1.SetToolTip(this.btnClose, "Close this form");
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // grpBoxStart
            // 
            this.grpBoxStart.Controls.Add(this.label2);
            this.grpBoxStart.Location = new System.Drawing.Point(12, 184);
            this.grpBoxStart.Name = "grpBoxStart";
            this.grpBoxStart.Size = new System.Drawing.Size(238, 215);
            this.grpBoxStart.TabIndex = 5;
            this.grpBoxStart.TabStop = false;
            this.grpBoxStart.Text = "Select a layer";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(9, 84);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(210, 13);
            this.label2.TabIndex = 0;
            this.label2.Text = "First select a polygon or (poly)line shapefile.";
            // 
            // grpBoxAttributesPolygon
            // 
            this.grpBoxAttributesPolygon.Controls.Add(this.grpBoxPerimeter);
            this.grpBoxAttributesPolygon.Controls.Add(this.grpBoxArea);
            this.grpBoxAttributesPolygon.Location = new System.Drawing.Point(263, 12);
            this.grpBoxAttributesPolygon.Name = "grpBoxAttributesPolygon";
            this.grpBoxAttributesPolygon.Size = new System.Drawing.Size(238, 215);
            this.grpBoxAttributesPolygon.TabIndex = 7;
            this.grpBoxAttributesPolygon.TabStop = false;
            this.grpBoxAttributesPolygon.Text = "Select attribute";
            // 
            // grpBoxPerimeter
            // 
            this.grpBoxPerimeter.Controls.Add(this.numPrecisionPerimeter);
            this.grpBoxPerimeter.Controls.Add(this.radioPerimeterNone);
            this.grpBoxPerimeter.Controls.Add(this.txtPerimeter);
            this.grpBoxPerimeter.Controls.Add(this.radioPerimeterNew);
            this.grpBoxPerimeter.Controls.Add(this.radioPerimeterExisting);
            this.grpBoxPerimeter.Controls.Add(this.cboPerimeter);
            this.grpBoxPerimeter.Location = new System.Drawing.Point(6, 117);
            this.grpBoxPerimeter.Name = "grpBoxPerimeter";
            this.grpBoxPerimeter.Size = new System.Drawing.Size(221, 89);
            this.grpBoxPerimeter.TabIndex = 6;
            this.grpBoxPerimeter.TabStop = false;
            this.grpBoxPerimeter.Text = "Perimeter";
            // 
            // numPrecisionPerimeter
            // 
            this.numPrecisionPerimeter.Location = new System.Drawing.Point(179, 42);
            this.numPrecisionPerimeter.Maximum = new decimal(new int[] {
            9,
            0,
            0,
            0});
            this.numPrecisionPerimeter.Name = "numPrecisionPerimeter";
            this.numPrecisionPerimeter.Size = new System.Drawing.Size(30, 20);
            this.numPrecisionPerimeter.TabIndex = 9;
            this.toolTip1.SetToolTip(this.numPrecisionPerimeter, "Number of decimals to use for this new field.");
            this.numPrecisionPerimeter.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
            // 
            // radioPerimeterNone
            // 
            this.radioPerimeterNone.AutoSize = true;
            this.radioPerimeterNone.Checked = true;
            this.radioPerimeterNone.Location = new System.Drawing.Point(6, 68);
            this.radioPerimeterNone.Name = "radioPerimeterNone";
            this.radioPerimeterNone.Size = new System.Drawing.Size(51, 17);
            this.radioPerimeterNone.TabIndex = 8;
            this.radioPerimeterNone.TabStop = true;
            this.radioPerimeterNone.Text = "None";
            this.toolTip1.SetToolTip(this.radioPerimeterNone, "The perimeter will not be updated");
            this.radioPerimeterNone.UseVisualStyleBackColor = true;
            this.radioPerimeterNone.CheckedChanged += new System.EventHandler(this.radioPerimeterNone_CheckedChanged);
            // 
            // txtPerimeter
            // 
            this.txtPerimeter.Location = new System.Drawing.Point(76, 42);
            this.txtPerimeter.MaxLength = 10;
            this.txtPerimeter.Name = "txtPerimeter";
            this.txtPerimeter.Size = new System.Drawing.Size(101, 20);
            this.txtPerimeter.TabIndex = 7;
            this.toolTip1.SetToolTip(this.txtPerimeter, "Enter new fieldname");
            this.txtPerimeter.TextChanged += new System.EventHandler(this.txtPerimeter_TextChanged);
            this.txtPerimeter.Enter += new System.EventHandler(this.txtPerimeter_Enter);
            // 
            // radioPerimeterNew
            // 
            this.radioPerimeterNew.AutoSize = true;
            this.radioPerimeterNew.Location = new System.Drawing.Point(6, 45);
            this.radioPerimeterNew.Name = "radioPerimeterNew";
            this.radioPerimeterNew.Size = new System.Drawing.Size(50, 17);
            this.radioPerimeterNew.TabIndex = 6;
            this.radioPerimeterNew.Text = "New:";
            this.radioPerimeterNew.UseVisualStyleBackColor = true;
            this.radioPerimeterNew.CheckedChanged += new System.EventHandler(this.radioPerimeterNew_CheckedChanged);
            // 
            // radioPerimeterExisting
            // 
            this.radioPerimeterExisting.AutoSize = true;
            this.radioPerimeterExisting.Location = new System.Drawing.Point(6, 19);
            this.radioPerimeterExisting.Name = "radioPerimeterExisting";
            this.radioPerimeterExisting.Size = new System.Drawing.Size(64, 17);
            this.radioPerimeterExisting.TabIndex = 5;
            this.radioPerimeterExisting.Text = "Existing:";
            this.radioPerimeterExisting.UseVisualStyleBackColor = true;
            this.radioPerimeterExisting.CheckedChanged += new System.EventHandler(this.radioPerimeterExisting_CheckedChanged);
            // 
            // cboPerimeter
            // 
            this.cboPerimeter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPerimeter.FormattingEnabled = true;
            this.cboPerimeter.Location = new System.Drawing.Point(76, 15);
            this.cboPerimeter.Name = "cboPerimeter";
            this.cboPerimeter.Size = new System.Drawing.Size(133, 21);
            this.cboPerimeter.TabIndex = 4;
            this.toolTip1.SetToolTip(this.cboPerimeter, "Select an existing field");
            this.cboPerimeter.Enter += new System.EventHandler(this.cboPerimeter_Enter);
            // 
            // grpBoxArea
            // 
            this.grpBoxArea.Controls.Add(this.numPrecisionArea);
            this.grpBoxArea.Controls.Add(this.radioAreaNone);
            this.grpBoxArea.Controls.Add(this.txtArea);
            this.grpBoxArea.Controls.Add(this.radioAreaNew);
            this.grpBoxArea.Controls.Add(this.radioAreaExisting);
            this.grpBoxArea.Controls.Add(this.cboArea);
            this.grpBoxArea.Location = new System.Drawing.Point(6, 19);
            this.grpBoxArea.Name = "grpBoxArea";
            this.grpBoxArea.Size = new System.Drawing.Size(221, 92);
            this.grpBoxArea.TabIndex = 5;
            this.grpBoxArea.TabStop = false;
            this.grpBoxArea.Text = "Area";
            // 
            // numPrecisionArea
            // 
            this.numPrecisionArea.Location = new System.Drawing.Point(179, 42);
            this.numPrecisionArea.Maximum = new decimal(new int[] {
            9,
            0,
            0,
            0});
            this.numPrecisionArea.Name = "numPrecisionArea";
            this.numPrecisionArea.Size = new System.Drawing.Size(30, 20);
            this.numPrecisionArea.TabIndex = 10;
            this.toolTip1.SetToolTip(this.numPrecisionArea, "Number of decimals to use for this new field.");
            this.numPrecisionArea.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
            // 
            // radioAreaNone
            // 
            this.radioAreaNone.AutoSize = true;
            this.radioAreaNone.Checked = true;
            this.radioAreaNone.Location = new System.Drawing.Point(6, 68);
            this.radioAreaNone.Name = "radioAreaNone";
            this.radioAreaNone.Size = new System.Drawing.Size(51, 17);
            this.radioAreaNone.TabIndex = 8;
            this.radioAreaNone.TabStop = true;
            this.radioAreaNone.Text = "None";
            this.toolTip1.SetToolTip(this.radioAreaNone, "The area will not be updated");
            this.radioAreaNone.UseVisualStyleBackColor = true;
            this.radioAreaNone.CheckedChanged += new System.EventHandler(this.radioAreaNone_CheckedChanged);
            // 
            // txtArea
            // 
            this.txtArea.Location = new System.Drawing.Point(76, 42);
            this.txtArea.MaxLength = 10;
            this.txtArea.Name = "txtArea";
            this.txtArea.Size = new System.Drawing.Size(101, 20);
            this.txtArea.TabIndex = 7;
            this.toolTip1.SetToolTip(this.txtArea, "Enter new fieldname");
            this.txtArea.TextChanged += new System.EventHandler(this.txtArea_TextChanged);
            this.txtArea.Enter += new System.EventHandler(this.txtArea_Enter);
            // 
            // radioAreaNew
            // 
            this.radioAreaNew.AutoSize = true;
            this.radioAreaNew.Location = new System.Drawing.Point(6, 45);
            this.radioAreaNew.Name = "radioAreaNew";
            this.radioAreaNew.Size = new System.Drawing.Size(50, 17);
            this.radioAreaNew.TabIndex = 6;
            this.radioAreaNew.Text = "New:";
            this.radioAreaNew.UseVisualStyleBackColor = true;
            this.radioAreaNew.CheckedChanged += new System.EventHandler(this.radioAreaNew_CheckedChanged);
            // 
            // radioAreaExisting
            // 
            this.radioAreaExisting.AutoSize = true;
            this.radioAreaExisting.Location = new System.Drawing.Point(6, 19);
            this.radioAreaExisting.Name = "radioAreaExisting";
            this.radioAreaExisting.Size = new System.Drawing.Size(64, 17);
            this.radioAreaExisting.TabIndex = 5;
            this.radioAreaExisting.Text = "Existing:";
            this.radioAreaExisting.UseVisualStyleBackColor = true;
            this.radioAreaExisting.CheckedChanged += new System.EventHandler(this.radioAreaExisting_CheckedChanged);
            // 
            // cboArea
            // 
            this.cboArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboArea.FormattingEnabled = true;
            this.cboArea.Location = new System.Drawing.Point(76, 15);
            this.cboArea.Name = "cboArea";
            this.cboArea.Size = new System.Drawing.Size(133, 21);
            this.cboArea.TabIndex = 4;
            this.toolTip1.SetToolTip(this.cboArea, "Select an existing field");
            this.cboArea.Enter += new System.EventHandler(this.cboArea_Enter);
            // 
            // grpBoxAttributesPolyline
            // 
            this.grpBoxAttributesPolyline.Controls.Add(this.groupBox3);
            this.grpBoxAttributesPolyline.Controls.Add(this.grpBoxLength);
            this.grpBoxAttributesPolyline.Location = new System.Drawing.Point(263, 235);
            this.grpBoxAttributesPolyline.Name = "grpBoxAttributesPolyline";
            this.grpBoxAttributesPolyline.Size = new System.Drawing.Size(238, 215);
            this.grpBoxAttributesPolyline.TabIndex = 8;
            this.grpBoxAttributesPolyline.TabStop = false;
            this.grpBoxAttributesPolyline.Text = "Select a layer";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.radioBearingNone);
            this.groupBox3.Controls.Add(this.txtBearing);
            this.groupBox3.Controls.Add(this.radioBearingNew);
            this.groupBox3.Controls.Add(this.radioBearingExisting);
            this.groupBox3.Controls.Add(this.cboBearing);
            this.groupBox3.Enabled = false;
            this.groupBox3.Location = new System.Drawing.Point(6, 117);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(221, 89);
            this.groupBox3.TabIndex = 6;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Bearing";
            this.groupBox3.Visible = false;
            // 
            // radioBearingNone
            // 
            this.radioBearingNone.AutoSize = true;
            this.radioBearingNone.Checked = true;
            this.radioBearingNone.Location = new System.Drawing.Point(6, 68);
            this.radioBearingNone.Name = "radioBearingNone";
            this.radioBearingNone.Size = new System.Drawing.Size(51, 17);
            this.radioBearingNone.TabIndex = 8;
            this.radioBearingNone.TabStop = true;
            this.radioBearingNone.Text = "None";
            this.radioBearingNone.UseVisualStyleBackColor = true;
            // 
            // txtBearing
            // 
            this.txtBearing.Location = new System.Drawing.Point(76, 42);
            this.txtBearing.MaxLength = 10;
            this.txtBearing.Name = "txtBearing";
            this.txtBearing.Size = new System.Drawing.Size(133, 20);
            this.txtBearing.TabIndex = 7;
            // 
            // radioBearingNew
            // 
            this.radioBearingNew.AutoSize = true;
            this.radioBearingNew.Location = new System.Drawing.Point(6, 45);
            this.radioBearingNew.Name = "radioBearingNew";
            this.radioBearingNew.Size = new System.Drawing.Size(50, 17);
            this.radioBearingNew.TabIndex = 6;
            this.radioBearingNew.Text = "New:";
            this.radioBearingNew.UseVisualStyleBackColor = true;
            // 
            // radioBearingExisting
            // 
            this.radioBearingExisting.AutoSize = true;
            this.radioBearingExisting.Location = new System.Drawing.Point(6, 19);
            this.radioBearingExisting.Name = "radioBearingExisting";
            this.radioBearingExisting.Size = new System.Drawing.Size(64, 17);
            this.radioBearingExisting.TabIndex = 5;
            this.radioBearingExisting.Text = "Existing:";
            this.radioBearingExisting.UseVisualStyleBackColor = true;
            // 
            // cboBearing
            // 
            this.cboBearing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBearing.FormattingEnabled = true;
            this.cboBearing.Location = new System.Drawing.Point(76, 15);
            this.cboBearing.Name = "cboBearing";
            this.cboBearing.Size = new System.Drawing.Size(133, 21);
            this.cboBearing.TabIndex = 4;
            // 
            // grpBoxLength
            // 
            this.grpBoxLength.Controls.Add(this.numPrecisionLength);
            this.grpBoxLength.Controls.Add(this.radioLengthNone);
            this.grpBoxLength.Controls.Add(this.txtLength);
            this.grpBoxLength.Controls.Add(this.radioLengthNew);
            this.grpBoxLength.Controls.Add(this.radioLengthExisting);
            this.grpBoxLength.Controls.Add(this.cboLength);
            this.grpBoxLength.Location = new System.Drawing.Point(6, 19);
            this.grpBoxLength.Name = "grpBoxLength";
            this.grpBoxLength.Size = new System.Drawing.Size(221, 92);
            this.grpBoxLength.TabIndex = 5;
            this.grpBoxLength.TabStop = false;
            this.grpBoxLength.Text = "Length";
            // 
            // numPrecisionLength
            // 
            this.numPrecisionLength.Location = new System.Drawing.Point(179, 42);
            this.numPrecisionLength.Maximum = new decimal(new int[] {
            9,
            0,
            0,
            0});
            this.numPrecisionLength.Name = "numPrecisionLength";
            this.numPrecisionLength.Size = new System.Drawing.Size(30, 20);
            this.numPrecisionLength.TabIndex = 10;
            this.toolTip1.SetToolTip(this.numPrecisionLength, "Number of decimals to use for this new field.");
            this.numPrecisionLength.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
            // 
            // radioLengthNone
            // 
            this.radioLengthNone.AutoSize = true;
            this.radioLengthNone.Checked = true;
            this.radioLengthNone.Location = new System.Drawing.Point(6, 68);
            this.radioLengthNone.Name = "radioLengthNone";
            this.radioLengthNone.Size = new System.Drawing.Size(51, 17);
            this.radioLengthNone.TabIndex = 8;
            this.radioLengthNone.TabStop = true;
            this.radioLengthNone.Text = "None";
            this.toolTip1.SetToolTip(this.radioLengthNone, "The length will not be updated");
            this.radioLengthNone.UseVisualStyleBackColor = true;
            this.radioLengthNone.CheckedChanged += new System.EventHandler(this.radioLengthNone_CheckedChanged);
            // 
            // txtLength
            // 
            this.txtLength.Location = new System.Drawing.Point(76, 42);
            this.txtLength.MaxLength = 10;
            this.txtLength.Name = "txtLength";
            this.txtLength.Size = new System.Drawing.Size(101, 20);
            this.txtLength.TabIndex = 7;
            this.toolTip1.SetToolTip(this.txtLength, "Enter new fieldname");
            this.txtLength.TextChanged += new System.EventHandler(this.txtLength_TextChanged);
            this.txtLength.Enter += new System.EventHandler(this.txtLength_Enter);
            // 
            // radioLengthNew
            // 
            this.radioLengthNew.AutoSize = true;
            this.radioLengthNew.Location = new System.Drawing.Point(6, 45);
            this.radioLengthNew.Name = "radioLengthNew";
            this.radioLengthNew.Size = new System.Drawing.Size(50, 17);
            this.radioLengthNew.TabIndex = 6;
            this.radioLengthNew.Text = "New:";
            this.radioLengthNew.UseVisualStyleBackColor = true;
            this.radioLengthNew.CheckedChanged += new System.EventHandler(this.radioLengthNew_CheckedChanged);
            // 
            // radioLengthExisting
            // 
            this.radioLengthExisting.AutoSize = true;
            this.radioLengthExisting.Location = new System.Drawing.Point(6, 19);
            this.radioLengthExisting.Name = "radioLengthExisting";
            this.radioLengthExisting.Size = new System.Drawing.Size(64, 17);
            this.radioLengthExisting.TabIndex = 5;
            this.radioLengthExisting.Text = "Existing:";
            this.radioLengthExisting.UseVisualStyleBackColor = true;
            this.radioLengthExisting.CheckedChanged += new System.EventHandler(this.radioLengthExisting_CheckedChanged);
            // 
            // cboLength
            // 
            this.cboLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLength.FormattingEnabled = true;
            this.cboLength.Location = new System.Drawing.Point(76, 15);
            this.cboLength.Name = "cboLength";
            this.cboLength.Size = new System.Drawing.Size(133, 21);
            this.cboLength.TabIndex = 4;
            this.toolTip1.SetToolTip(this.cboLength, "Select an existing field");
            this.cboLength.Enter += new System.EventHandler(this.cboLength_Enter);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.StatusLabel,
            this.toolStripStatusLabel1});
            this.statusStrip1.Location = new System.Drawing.Point(0, 457);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(263, 22);
            this.statusStrip1.SizingGrip = false;
            this.statusStrip1.TabIndex = 9;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // StatusLabel
            // 
            this.StatusLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.StatusLabel.Name = "StatusLabel";
            this.StatusLabel.Padding = new System.Windows.Forms.Padding(10, 0, 0, 0);
            this.StatusLabel.Size = new System.Drawing.Size(248, 17);
            this.StatusLabel.Spring = true;
            this.StatusLabel.Text = " ";
            this.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.StatusLabel.TextChanged += new System.EventHandler(this.StatusLabel_TextChanged);
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.ActiveLinkColor = System.Drawing.Color.Blue;
            this.toolStripStatusLabel1.IsLink = true;
            this.toolStripStatusLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new System.Drawing.Size(127, 17);
            this.toolStripStatusLabel1.Tag = "http:// Www.mapwindow.org/wiki/index.php/MapWindow:Desktop:EvteRel.UpdateMeasure" +
    "ments";
            this.toolStripStatusLabel1.Text = "MapWindow Wiki help";
            this.toolStripStatusLabel1.Visible = false;
            this.toolStripStatusLabel1.VisitedLinkColor = System.Drawing.Color.Blue;
            this.toolStripStatusLabel1.Click += new System.EventHandler(this.toolStripStatusLabel1_Click);
            // 
            // ProgBar
            // 
            this.ProgBar.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(255)))), ((int)(((byte)(128)))));
            this.ProgBar.Location = new System.Drawing.Point(12, 433);
            this.ProgBar.Name = "ProgBar";
            this.ProgBar.Size = new System.Drawing.Size(238, 17);
            this.ProgBar.Step = 1;
            this.ProgBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            this.ProgBar.TabIndex = 10;
            this.ProgBar.Visible = false;
            // 
            // toolTip1
            // 
            this.toolTip1.AutoPopDelay = 5000;
            this.toolTip1.InitialDelay = 100;
            this.toolTip1.IsBalloon = true;
            this.toolTip1.ReshowDelay = 100;
            // 
            // txtTest
            // 
            this.txtTest.Location = new System.Drawing.Point(331, 9);
            this.txtTest.Multiline = true;
            this.txtTest.Name = "txtTest";
            this.txtTest.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtTest.Size = new System.Drawing.Size(182, 259);
            this.txtTest.TabIndex = 11;
            // 
            // frmUpdateMeasurements
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(263, 479);
            this.Controls.Add(this.txtTest);
            this.Controls.Add(this.ProgBar);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.grpBoxAttributesPolyline);
            this.Controls.Add(this.grpBoxAttributesPolygon);
            this.Controls.Add(this.grpBoxStart);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnUpdateMeasurements);
            this.Controls.Add(this.groupBox1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmUpdateMeasurements";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Update measurements";
            this.Load += new System.EventHandler(this.frmUpdateMeasurements_Load);
            this.Shown += new System.EventHandler(this.frmUpdateMeasurements_Shown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.grpBoxStart.ResumeLayout(false);
            this.grpBoxStart.PerformLayout();
            this.grpBoxAttributesPolygon.ResumeLayout(false);
            this.grpBoxPerimeter.ResumeLayout(false);
            this.grpBoxPerimeter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionPerimeter)).EndInit();
            this.grpBoxArea.ResumeLayout(false);
            this.grpBoxArea.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionArea)).EndInit();
            this.grpBoxAttributesPolyline.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.grpBoxLength.ResumeLayout(false);
            this.grpBoxLength.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPrecisionLength)).EndInit();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion Controls and other code generated stuff

        #endregion Globals

        //Construction/Destruction

        #region Construction and Destruction

        /// <summary>
        /// Contructor for the Form
        /// </summary>
        /// <param name="IMapWin"></param>
        public frmUpdateMeasurements(IMapWin IMapWin)
        {
            // Controls must exist before init runs, because init and the class it creates fill and
            // move them.
            InitializeComponent();

            // Stored before init, because init builds clsUpdateMeasurements from this handle.
            _mapWin = IMapWin;

            try
            {
                init();
            }
            catch (Exception ex)
            {
                // Any failure from init, including ProjectionUnknown, escapes the constructor, so
                // the form is never handed to its caller.
                throw ex;
            }
        }

        /// <summary>
        /// deconstructor
        /// </summary>
        ~frmUpdateMeasurements()
        {
            // reset the cursor
            this.Cursor = Cursors.Default;
            _mapWin = null;
            cls = null;
        }

        #endregion Construction and destruction

        //methods

        #region Methods

        /// <summary>
        /// Intializes the forms
        /// </summary>
        private void init()
        {
            try
            {
                // cls is assigned before the layer list is filled, because any selection change
                // made while filling runs cboLayer_SelectedIndexChanged, which calls into cls.
                cls = new EvteRel.UpdateMeasurements.Classes.clsUpdateMeasurements(_mapWin);
                cls.FillComboboxLayers(this);

                //show all the start.
                grpBoxAttributesPolygon.Location = grpBoxStart.Location;
                // Both attribute boxes take the same spot, so whichever one ShowHideGroupBoxes
                // makes visible appears where the start box was.
                grpBoxAttributesPolyline.Location = grpBoxStart.Location;

                // Until the first progress or error message arrives, the status bar shows the
                // assembly version.
                this.StatusLabel.Text = "Version " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
            }
            catch (ProjectionUnknown ex)
            {
                // A layer without a projection gets its own titled error box, and is then rethrown
                // like any other error.
                MessageBox.Show(ex.Message, "Projection not set for this layer.", MessageBoxButtons.OK, MessageBoxIcon.Error);
                throw ex;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error in init: " + ex.ToString());
                throw ex;
            }
        }

        /// <summary>
        /// where the user chooses a new layer with different properties
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboLayer_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // A new layer needs its field lists refilled, so fillField is true here; a change
                // of units passes false instead.
                showRestOfForm(true);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error in cboLayer_SelectedIndexChanged: " + ex.ToString());
            }
        }

        /// <summary>
        /// displays the properties of the layer
        /// </summary>
        /// <param name="fillField"></param>
        private void showRestOfForm(Boolean fillField)
        {
            MyLayersList selectedLayer = (MyLayersList)this.cboLayers.SelectedItem;
            // With no layer to pick, a change of units has nothing to show.
            if (selectedLayer == null)
                return;
            // The Tag keeps the fixed "Layertype: " prefix, so the text is rebuilt from it on each
            // call rather than appended to.
            lblLayerType.Text = lblLayerType.Tag + selectedLayer.LayerType.ToString();

            // Showing the right group box must come before the button check, because
            // enableBtnUpdateMeasurements reads which box is visible.
            cls.ShowHideGroupBoxes(this, selectedLayer.LayerType);
            if (fillField)
            {
                cls.FillFields(this, selectedLayer);
            }

            enableBtnUpdateMeasurements();
        }

        private void frmUpdateMeasurements_Shown(object sender, EventArgs e)
        {
            // Visible reads false for every child until the form itself is on screen, so any check
            // made during construction leaves the button disabled; this runs the check again once
            // the form is shown.
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// close the plugin
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// update the measurements
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnUpdateMeasurements_Click(object sender, EventArgs e)
        {
            try
            {
                // The button is not enabled again here; it only comes back when a later radio,
                // text or layer change runs enableBtnUpdateMeasurements.
                btnUpdateMeasurements.Enabled = false;
                this.Cursor = Cursors.WaitCursor;

                // Work runs on the UI thread; the status and progress updates paint only through
                // the DoEvents calls in Error and StatusLabel_TextChanged.
                cls.UpdateMeasurements(this);

                ProgBar.Visible = false;
                StatusLabel.Text = "Finished updating measurement values";

                //Update the view
                _mapWin.Plugins.BroadcastMessage("TABLESTRUCTURECHANGED");
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error in btnUpdateMeasurements_Click: " + ex);
            }
            finally
            {
                // Runs whether the update succeeded or failed, so the wait cursor never stays
                // after an error.
                this.Cursor = Cursors.Default;
            }
        }

        #endregion Methods

        #region ICallBack Methods

        /// <summary>
        /// create a callback interface for the shapfile class methods
        /// </summary>
        /// <param name="KeyOfSender"></param>
        /// <param name="ErrorMsg"></param>
        public void Error(string KeyOfSender, string ErrorMsg)
        {
            // Errors reported by the callback show in the status bar only, not in a message box,
            // and the update carries on.
            StatusLabel.Text = ErrorMsg;
            // Pumps messages so the new text paints at once while the caller is still busy.
            Application.DoEvents();
        }

        /// <summary>
        /// create a callback interface for the shapfile class methods
        /// </summary>
        /// <param name="KeyOfSender"></param>
        /// <param name="Percent"></param>
        /// <param name="Message"></param>
        public void Progress(string KeyOfSender, int Percent, string Message)
        {
            ProgBar.Value = Percent;
            StatusLabel.Text = Message;
        }

        #endregion ICallBack Methods

        #region Events, various...

        #region frmUpdateMeasurements Events

        /// <summary>
        /// evaluate the button to see if it should be enabled
        /// </summary>
        private void enableBtnUpdateMeasurements()
        {
            // The button starts disabled, so if neither attribute box is visible (for example
            // before a layer is chosen) it stays off.
            Boolean enabled = false;

            if (grpBoxAttributesPolygon.Visible)
            {
                // For polygons, at least one of area or perimeter must be set to something other
                // than None. Any measurement set to New must also pass isCorrectNewValue.
                enabled = radioAreaNone.Checked == false || radioPerimeterNone.Checked == false;
                if (enabled)
                {
                    if (radioAreaNew.Checked)
                    {
                        enabled = isCorrectNewValue(txtArea, cboArea);
                    }
                    if (enabled)
                    {
                        if (radioPerimeterNew.Checked)
                        {
                            enabled = isCorrectNewValue(txtPerimeter, cboPerimeter);
                        }
                    }
                }
            }
            if (grpBoxAttributesPolyline.Visible)
            {
                // This assigns enabled outright, so if both boxes were visible the polyline result
                // would replace the polygon one.
                enabled = radioLengthNone.Checked == false;
                if (enabled)
                {
                    if (radioLengthNew.Checked)
                    {
                        enabled = isCorrectNewValue(txtLength, cboLength);
                    }
                }
            }

            btnUpdateMeasurements.Enabled = enabled;
        }

        /// <summary>
        /// validates the input
        /// </summary>
        /// <param name="txtBox"></param>
        /// <param name="cboBox"></param>
        /// <returns></returns>
        private Boolean isCorrectNewValue(TextBox txtBox, ComboBox cboBox)
        {
            // A new field name is accepted only when it is not blank and is not the exact text of
            // an entry in the matching existing-field list. Example: txtArea "AREA" while cboArea
            // lists "AREA" gives FindStringExact an index of 0 or more, so the method returns
            // false and the button stays disabled.
            if (txtBox.Text == "")
                return false;
            if (cboBox.FindStringExact(txtBox.Text) > -1)
                return false;

            return true;
        }

        #endregion frmUpdateMeasurements Events

        #region Perimeter Events

        /// <summary>
        /// Checks if the new radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioPerimeterNew_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the existing radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioPerimeterExisting_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the none radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioPerimeterNone_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        #endregion Perimeter Events

        #region Area events

        /// <summary>
        /// Checks if the existing radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioAreaExisting_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the new radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioAreaNew_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the none radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioAreaNone_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the existing radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioLengthExisting_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the new radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioLengthNew_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Checks if the none radio option is active
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioLengthNone_CheckedChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        /// <summary>
        /// Each keystroke in a new-field name re-checks the button, so a name that collides with an
        /// existing field disables it at once.
        /// </summary>
        private void txtArea_TextChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        private void txtArea_Enter(object sender, EventArgs e)
        {
            // Clicking into the name box selects the New option, whose CheckedChanged handler then
            // re-checks the button.
            this.radioAreaNew.Checked = true;
        }

        private void txtPerimeter_TextChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        private void txtPerimeter_Enter(object sender, EventArgs e)
        {
            this.radioPerimeterNew.Checked = true;
        }

        private void txtLength_TextChanged(object sender, EventArgs e)
        {
            enableBtnUpdateMeasurements();
        }

        private void txtLength_Enter(object sender, EventArgs e)
        {
            this.radioLengthNew.Checked = true;
        }

        private void StatusLabel_TextChanged(object sender, EventArgs e)
        {
            // Pumps messages on every status text change, so messages set from inside the long
            // update loop still paint.
            Application.DoEvents();
        }

        private void cboArea_Enter(object sender, EventArgs e)
        {
            // Entering the field list selects Existing, so a chosen field is used without a
            // separate radio click.
            this.radioAreaExisting.Checked = true;
        }

        private void cboPerimeter_Enter(object sender, EventArgs e)
        {
            this.radioPerimeterExisting.Checked = true;
        }

        private void cboLength_Enter(object sender, EventArgs e)
        {
            this.radioLengthExisting.Checked = true;
        }

        /// <summary>
        /// A change of units only re-shows the form and re-checks the button; passing false keeps
        /// the field lists and the user's choices as they are.
        /// </summary>
        private void cboCalculatedUnits_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // don't overwrite the value they set
                showRestOfForm(false);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error in cboCalculatedUnits_SelectedIndexChanged: " + ex.ToString());
            }
        }

        #endregion Area events

        #region Director events

        private void cboShpUnits_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // don't overwrite the value they set
                showRestOfForm(false);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error in cboShpUnits_SelectedIndexChanged: " + ex.ToString());
            }
        }

        #endregion Director events

        #endregion Events, various...

        /// <summary>
        /// The handler is attached in InitializeComponent but does nothing; setup happens in the
        /// constructor through init.
        /// </summary>
        private void frmUpdateMeasurements_Load(object sender, EventArgs e)
        {
        }

        private void toolStripStatusLabel1_Click(object sender, EventArgs e)
        {
            ToolStripLabel linkLabel = (ToolStripLabel)sender;
            // The link target is kept in the label's Tag and handed to Process.Start, which lets
            // the shell open it.
            string target = linkLabel.Tag.ToString();
            try
            {
                Process.Start(target);
            }
            catch (System.ComponentModel.Win32Exception noBrowser)
            {
                // Only a Win32Exception with this one ErrorCode shows its message; any other
                // Win32Exception is caught and ignored without notice.
                if (noBrowser.ErrorCode == -2147467259)
                    MessageBox.Show(noBrowser.Message);
            }
            catch (System.Exception other)
            {
                // Any other failure to start the target is shown as a plain message box.
                MessageBox.Show(other.Message);
            }
        }
    }
}
