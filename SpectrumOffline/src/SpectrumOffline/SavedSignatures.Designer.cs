namespace SpectrumOffline
{
    partial class SavedSignatures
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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle11 = new System.Windows.Forms.DataGridViewCellStyle();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SavedSignatures));
            this.panel1 = new System.Windows.Forms.Panel();
            this.grd = new System.Windows.Forms.DataGridView();
            this.Choose = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Delete = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.panes = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.u_value = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lt = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.g = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.glass_1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.glass_2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.glass_3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.glass_4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gas_1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gas_2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gas_3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cavity_1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cavity_2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.cavity_3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.signature = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.signature_id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.saved_signature_id = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btn_delete = new System.Windows.Forms.Button();
            this.btn_load = new System.Windows.Forms.Button();
            this.btn_cancel = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grd)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.grd);
            this.panel1.Location = new System.Drawing.Point(2, 35);
            this.panel1.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(967, 373);
            this.panel1.TabIndex = 1;
            // 
            // grd
            // 
            this.grd.AllowUserToAddRows = false;
            this.grd.AllowUserToDeleteRows = false;
            this.grd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grd.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Choose,
            this.Delete,
            this.panes,
            this.u_value,
            this.lt,
            this.g,
            this.glass_1,
            this.glass_2,
            this.glass_3,
            this.glass_4,
            this.gas_1,
            this.gas_2,
            this.gas_3,
            this.cavity_1,
            this.cavity_2,
            this.cavity_3,
            this.signature,
            this.signature_id,
            this.saved_signature_id});
            this.grd.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grd.Location = new System.Drawing.Point(0, 0);
            this.grd.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.grd.MultiSelect = false;
            this.grd.Name = "grd";
            this.grd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.grd.Size = new System.Drawing.Size(967, 373);
            this.grd.TabIndex = 1;
            this.grd.SelectionChanged += new System.EventHandler(this.grd_SelectionChanged);
            // 
            // Choose
            // 
            this.Choose.Frozen = true;
            this.Choose.HeaderText = "choose";
            this.Choose.Name = "Choose";
            this.Choose.ReadOnly = true;
            this.Choose.Visible = false;
            this.Choose.Width = 80;
            // 
            // Delete
            // 
            this.Delete.Frozen = true;
            this.Delete.HeaderText = "delete";
            this.Delete.Name = "Delete";
            this.Delete.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.Delete.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.Delete.Visible = false;
            this.Delete.Width = 42;
            // 
            // panes
            // 
            this.panes.Frozen = true;
            this.panes.HeaderText = "panes";
            this.panes.Name = "panes";
            this.panes.ReadOnly = true;
            this.panes.Width = 48;
            // 
            // u_value
            // 
            this.u_value.Frozen = true;
            this.u_value.HeaderText = "u value";
            this.u_value.Name = "u_value";
            this.u_value.ReadOnly = true;
            this.u_value.Width = 52;
            // 
            // lt
            // 
            this.lt.Frozen = true;
            this.lt.HeaderText = "lt";
            this.lt.Name = "lt";
            this.lt.ReadOnly = true;
            this.lt.Width = 28;
            // 
            // g
            // 
            this.g.Frozen = true;
            this.g.HeaderText = "g";
            this.g.Name = "g";
            this.g.ReadOnly = true;
            this.g.Width = 32;
            // 
            // glass_1
            // 
            dataGridViewCellStyle5.NullValue = null;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.glass_1.DefaultCellStyle = dataGridViewCellStyle5;
            this.glass_1.Frozen = true;
            this.glass_1.HeaderText = "glass 1";
            this.glass_1.Name = "glass_1";
            this.glass_1.ReadOnly = true;
            this.glass_1.Width = 120;
            // 
            // glass_2
            // 
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.glass_2.DefaultCellStyle = dataGridViewCellStyle6;
            this.glass_2.Frozen = true;
            this.glass_2.HeaderText = "glass 2";
            this.glass_2.Name = "glass_2";
            this.glass_2.ReadOnly = true;
            this.glass_2.Width = 120;
            // 
            // glass_3
            // 
            dataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.glass_3.DefaultCellStyle = dataGridViewCellStyle7;
            this.glass_3.Frozen = true;
            this.glass_3.HeaderText = "glass 3";
            this.glass_3.Name = "glass_3";
            this.glass_3.ReadOnly = true;
            this.glass_3.Width = 120;
            // 
            // glass_4
            // 
            dataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.glass_4.DefaultCellStyle = dataGridViewCellStyle8;
            this.glass_4.Frozen = true;
            this.glass_4.HeaderText = "glass 4";
            this.glass_4.Name = "glass_4";
            this.glass_4.ReadOnly = true;
            this.glass_4.Width = 120;
            // 
            // gas_1
            // 
            dataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gas_1.DefaultCellStyle = dataGridViewCellStyle9;
            this.gas_1.Frozen = true;
            this.gas_1.HeaderText = "gas 1";
            this.gas_1.Name = "gas_1";
            this.gas_1.ReadOnly = true;
            this.gas_1.Width = 50;
            // 
            // gas_2
            // 
            dataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gas_2.DefaultCellStyle = dataGridViewCellStyle10;
            this.gas_2.Frozen = true;
            this.gas_2.HeaderText = "gas 2";
            this.gas_2.Name = "gas_2";
            this.gas_2.ReadOnly = true;
            this.gas_2.Width = 50;
            // 
            // gas_3
            // 
            dataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.gas_3.DefaultCellStyle = dataGridViewCellStyle11;
            this.gas_3.Frozen = true;
            this.gas_3.HeaderText = "gas 3";
            this.gas_3.Name = "gas_3";
            this.gas_3.ReadOnly = true;
            this.gas_3.Width = 50;
            // 
            // cavity_1
            // 
            this.cavity_1.Frozen = true;
            this.cavity_1.HeaderText = "cavity 1";
            this.cavity_1.Name = "cavity_1";
            this.cavity_1.ReadOnly = true;
            this.cavity_1.Width = 40;
            // 
            // cavity_2
            // 
            this.cavity_2.Frozen = true;
            this.cavity_2.HeaderText = "cavity 2";
            this.cavity_2.Name = "cavity_2";
            this.cavity_2.ReadOnly = true;
            this.cavity_2.Width = 40;
            // 
            // cavity_3
            // 
            this.cavity_3.Frozen = true;
            this.cavity_3.HeaderText = "cavity 3";
            this.cavity_3.Name = "cavity_3";
            this.cavity_3.ReadOnly = true;
            this.cavity_3.Width = 40;
            // 
            // signature
            // 
            this.signature.Frozen = true;
            this.signature.HeaderText = "signature";
            this.signature.Name = "signature";
            this.signature.ReadOnly = true;
            this.signature.Visible = false;
            // 
            // signature_id
            // 
            this.signature_id.Frozen = true;
            this.signature_id.HeaderText = "signature_id";
            this.signature_id.Name = "signature_id";
            this.signature_id.ReadOnly = true;
            this.signature_id.Visible = false;
            // 
            // saved_signature_id
            // 
            this.saved_signature_id.HeaderText = "saved_signature_id";
            this.saved_signature_id.Name = "saved_signature_id";
            this.saved_signature_id.ReadOnly = true;
            this.saved_signature_id.Visible = false;
            // 
            // btn_delete
            // 
            this.btn_delete.Enabled = false;
            this.btn_delete.Location = new System.Drawing.Point(732, 5);
            this.btn_delete.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.btn_delete.Name = "btn_delete";
            this.btn_delete.Size = new System.Drawing.Size(74, 22);
            this.btn_delete.TabIndex = 2;
            this.btn_delete.Text = "delete";
            this.btn_delete.UseVisualStyleBackColor = true;
            this.btn_delete.Click += new System.EventHandler(this.btn_delete_Click);
            // 
            // btn_load
            // 
            this.btn_load.Enabled = false;
            this.btn_load.Location = new System.Drawing.Point(814, 5);
            this.btn_load.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.btn_load.Name = "btn_load";
            this.btn_load.Size = new System.Drawing.Size(74, 22);
            this.btn_load.TabIndex = 3;
            this.btn_load.Text = "load";
            this.btn_load.UseVisualStyleBackColor = true;
            this.btn_load.Click += new System.EventHandler(this.btn_load_Click);
            // 
            // btn_cancel
            // 
            this.btn_cancel.Location = new System.Drawing.Point(894, 5);
            this.btn_cancel.Name = "btn_cancel";
            this.btn_cancel.Size = new System.Drawing.Size(75, 23);
            this.btn_cancel.TabIndex = 4;
            this.btn_cancel.Text = "cancel";
            this.btn_cancel.UseVisualStyleBackColor = true;
            this.btn_cancel.Click += new System.EventHandler(this.btn_cancel_Click);
            // 
            // SavedSignatures
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(974, 414);
            this.Controls.Add(this.btn_cancel);
            this.Controls.Add(this.btn_load);
            this.Controls.Add(this.btn_delete);
            this.Controls.Add(this.panel1);
            this.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.Name = "SavedSignatures";
            this.Text = "Open";
            this.Load += new System.EventHandler(this.SavedSignatures_Load);
            this.ResizeEnd += new System.EventHandler(this.SavedSignatures_ResizeEnd);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grd)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.DataGridView grd;
        private System.Windows.Forms.Button btn_delete;
        private System.Windows.Forms.Button btn_load;
        private System.Windows.Forms.Button btn_cancel;
        private System.Windows.Forms.DataGridViewTextBoxColumn Choose;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Delete;
        private System.Windows.Forms.DataGridViewTextBoxColumn panes;
        private System.Windows.Forms.DataGridViewTextBoxColumn u_value;
        private System.Windows.Forms.DataGridViewTextBoxColumn lt;
        private System.Windows.Forms.DataGridViewTextBoxColumn g;
        private System.Windows.Forms.DataGridViewTextBoxColumn glass_1;
        private System.Windows.Forms.DataGridViewTextBoxColumn glass_2;
        private System.Windows.Forms.DataGridViewTextBoxColumn glass_3;
        private System.Windows.Forms.DataGridViewTextBoxColumn glass_4;
        private System.Windows.Forms.DataGridViewTextBoxColumn gas_1;
        private System.Windows.Forms.DataGridViewTextBoxColumn gas_2;
        private System.Windows.Forms.DataGridViewTextBoxColumn gas_3;
        private System.Windows.Forms.DataGridViewTextBoxColumn cavity_1;
        private System.Windows.Forms.DataGridViewTextBoxColumn cavity_2;
        private System.Windows.Forms.DataGridViewTextBoxColumn cavity_3;
        private System.Windows.Forms.DataGridViewTextBoxColumn signature;
        private System.Windows.Forms.DataGridViewTextBoxColumn signature_id;
        private System.Windows.Forms.DataGridViewTextBoxColumn saved_signature_id;

    }
}
