namespace SpectrumOffline
{
    partial class NoiseControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NoiseControl));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.NoiseControlInstructions = new System.Windows.Forms.Label();
            this.RwLabel = new System.Windows.Forms.Label();
            this.RwCLabel = new System.Windows.Forms.Label();
            this.RwCtrLabel = new System.Windows.Forms.Label();
            this.Rw = new System.Windows.Forms.TextBox();
            this.RwC = new System.Windows.Forms.TextBox();
            this.RwCtr = new System.Windows.Forms.TextBox();
            this.Search = new System.Windows.Forms.Button();
            this.grd = new System.Windows.Forms.DataGridView();
            this.Thickness = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colRw = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colRwC = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colRwCtr = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colConfiguration = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colIGUType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.signature_id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Signature = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Select = new System.Windows.Forms.Button();
            this.Counter = new System.Windows.Forms.Label();
            this.norows = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.grd)).BeginInit();
            this.SuspendLayout();
            // 
            // NoiseControlInstructions
            // 
            this.NoiseControlInstructions.Location = new System.Drawing.Point(13, 13);
            this.NoiseControlInstructions.Name = "NoiseControlInstructions";
            this.NoiseControlInstructions.Size = new System.Drawing.Size(468, 51);
            this.NoiseControlInstructions.TabIndex = 0;
            this.NoiseControlInstructions.Text = resources.GetString("NoiseControlInstructions.Text");
            // 
            // RwLabel
            // 
            this.RwLabel.AutoSize = true;
            this.RwLabel.Location = new System.Drawing.Point(523, 10);
            this.RwLabel.Name = "RwLabel";
            this.RwLabel.Size = new System.Drawing.Size(23, 13);
            this.RwLabel.TabIndex = 1;
            this.RwLabel.Text = "Rw";
            // 
            // RwCLabel
            // 
            this.RwCLabel.AutoSize = true;
            this.RwCLabel.Location = new System.Drawing.Point(504, 36);
            this.RwCLabel.Name = "RwCLabel";
            this.RwCLabel.Size = new System.Drawing.Size(42, 13);
            this.RwCLabel.TabIndex = 2;
            this.RwCLabel.Text = "Rw + C";
            // 
            // RwCtrLabel
            // 
            this.RwCtrLabel.AutoSize = true;
            this.RwCtrLabel.Location = new System.Drawing.Point(498, 62);
            this.RwCtrLabel.Name = "RwCtrLabel";
            this.RwCtrLabel.Size = new System.Drawing.Size(48, 13);
            this.RwCtrLabel.TabIndex = 3;
            this.RwCtrLabel.Text = "Rw + Ctr";
            // 
            // Rw
            // 
            this.Rw.Location = new System.Drawing.Point(549, 6);
            this.Rw.Name = "Rw";
            this.Rw.Size = new System.Drawing.Size(40, 20);
            this.Rw.TabIndex = 4;
            // 
            // RwC
            // 
            this.RwC.Location = new System.Drawing.Point(549, 32);
            this.RwC.Name = "RwC";
            this.RwC.Size = new System.Drawing.Size(40, 20);
            this.RwC.TabIndex = 5;
            // 
            // RwCtr
            // 
            this.RwCtr.Location = new System.Drawing.Point(549, 58);
            this.RwCtr.Name = "RwCtr";
            this.RwCtr.Size = new System.Drawing.Size(40, 20);
            this.RwCtr.TabIndex = 6;
            // 
            // Search
            // 
            this.Search.Location = new System.Drawing.Point(600, 56);
            this.Search.Name = "Search";
            this.Search.Size = new System.Drawing.Size(75, 23);
            this.Search.TabIndex = 7;
            this.Search.Text = "Search";
            this.Search.UseVisualStyleBackColor = true;
            this.Search.Click += new System.EventHandler(this.Search_Click);
            // 
            // grd
            // 
            this.grd.AllowUserToAddRows = false;
            this.grd.AllowUserToDeleteRows = false;
            this.grd.AllowUserToOrderColumns = true;
            this.grd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Thickness,
            this.colRw,
            this.colRwC,
            this.colRwCtr,
            this.colConfiguration,
            this.colIGUType,
            this.signature_id,
            this.Signature});
            this.grd.Location = new System.Drawing.Point(16, 85);
            this.grd.MultiSelect = false;
            this.grd.Name = "grd";
            this.grd.ReadOnly = true;
            this.grd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.grd.Size = new System.Drawing.Size(660, 283);
            this.grd.TabIndex = 8;
            // 
            // Thickness
            // 
            this.Thickness.DataPropertyName = "thickness";
            this.Thickness.HeaderText = "Thickness (mm)";
            this.Thickness.Name = "Thickness";
            this.Thickness.ReadOnly = true;
            this.Thickness.Width = 82;
            // 
            // colRw
            // 
            this.colRw.DataPropertyName = "rw";
            this.colRw.HeaderText = "Rw (dB)";
            this.colRw.Name = "colRw";
            this.colRw.ReadOnly = true;
            this.colRw.Width = 52;
            // 
            // colRwC
            // 
            this.colRwC.DataPropertyName = "rwc";
            this.colRwC.HeaderText = "Rw+C (dB)";
            this.colRwC.Name = "colRwC";
            this.colRwC.ReadOnly = true;
            this.colRwC.Width = 63;
            // 
            // colRwCtr
            // 
            this.colRwCtr.DataPropertyName = "rwctr";
            this.colRwCtr.HeaderText = "Rw+Ctr (dB)";
            this.colRwCtr.Name = "colRwCtr";
            this.colRwCtr.ReadOnly = true;
            this.colRwCtr.Width = 67;
            // 
            // colConfiguration
            // 
            this.colConfiguration.DataPropertyName = "configuration";
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.colConfiguration.DefaultCellStyle = dataGridViewCellStyle2;
            this.colConfiguration.HeaderText = "Configuration";
            this.colConfiguration.Name = "colConfiguration";
            this.colConfiguration.ReadOnly = true;
            this.colConfiguration.Width = 281;
            // 
            // colIGUType
            // 
            this.colIGUType.DataPropertyName = "igutype";
            this.colIGUType.HeaderText = "Number Panes";
            this.colIGUType.Name = "colIGUType";
            this.colIGUType.ReadOnly = true;
            this.colIGUType.Width = 56;
            // 
            // signature_id
            // 
            this.signature_id.DataPropertyName = "signature_id";
            this.signature_id.HeaderText = "Signature ID";
            this.signature_id.Name = "signature_id";
            this.signature_id.ReadOnly = true;
            this.signature_id.Visible = false;
            // 
            // Signature
            // 
            this.Signature.DataPropertyName = "signature";
            this.Signature.HeaderText = "Signature";
            this.Signature.Name = "Signature";
            this.Signature.ReadOnly = true;
            this.Signature.Visible = false;
            // 
            // Select
            // 
            this.Select.Enabled = false;
            this.Select.Location = new System.Drawing.Point(600, 384);
            this.Select.Name = "Select";
            this.Select.Size = new System.Drawing.Size(75, 23);
            this.Select.TabIndex = 9;
            this.Select.Text = "Select";
            this.Select.UseVisualStyleBackColor = true;
            this.Select.Click += new System.EventHandler(this.Select_Click);
            // 
            // Counter
            // 
            this.Counter.AutoSize = true;
            this.Counter.Location = new System.Drawing.Point(16, 61);
            this.Counter.Name = "Counter";
            this.Counter.Size = new System.Drawing.Size(13, 13);
            this.Counter.TabIndex = 10;
            this.Counter.Text = "0";
            // 
            // norows
            // 
            this.norows.AutoSize = true;
            this.norows.BackColor = System.Drawing.SystemColors.ControlDark;
            this.norows.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.norows.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.norows.Location = new System.Drawing.Point(278, 229);
            this.norows.Name = "norows";
            this.norows.Size = new System.Drawing.Size(120, 13);
            this.norows.TabIndex = 11;
            this.norows.Text = "No matching entries";
            // 
            // NoiseControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(687, 417);
            this.Controls.Add(this.norows);
            this.Controls.Add(this.Counter);
            this.Controls.Add(this.Select);
            this.Controls.Add(this.grd);
            this.Controls.Add(this.Search);
            this.Controls.Add(this.RwCtr);
            this.Controls.Add(this.RwC);
            this.Controls.Add(this.Rw);
            this.Controls.Add(this.RwCtrLabel);
            this.Controls.Add(this.RwCLabel);
            this.Controls.Add(this.RwLabel);
            this.Controls.Add(this.NoiseControlInstructions);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "NoiseControl";
            this.Text = "NoiseControl";
            ((System.ComponentModel.ISupportInitialize)(this.grd)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label NoiseControlInstructions;
        private System.Windows.Forms.Label RwLabel;
        private System.Windows.Forms.Label RwCLabel;
        private System.Windows.Forms.Label RwCtrLabel;
        private System.Windows.Forms.TextBox Rw;
        private System.Windows.Forms.TextBox RwC;
        private System.Windows.Forms.TextBox RwCtr;
        private System.Windows.Forms.Button Search;
        private System.Windows.Forms.DataGridView grd;
        private System.Windows.Forms.Button Select;
        private System.Windows.Forms.Label Counter;
        private System.Windows.Forms.Label norows;
        private System.Windows.Forms.DataGridViewTextBoxColumn Thickness;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRw;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRwC;
        private System.Windows.Forms.DataGridViewTextBoxColumn colRwCtr;
        private System.Windows.Forms.DataGridViewTextBoxColumn colConfiguration;
        private System.Windows.Forms.DataGridViewTextBoxColumn colIGUType;
        private System.Windows.Forms.DataGridViewTextBoxColumn signature_id;
        private System.Windows.Forms.DataGridViewTextBoxColumn Signature;
    }
}
