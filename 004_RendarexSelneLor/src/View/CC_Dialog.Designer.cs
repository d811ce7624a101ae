namespace Rendarex.SelneLor.View {
    partial class CC_Dialog {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.tagStep1 = new System.Windows.Forms.Label();
            this.tagStep2 = new System.Windows.Forms.Label();
            this.tagStep3 = new System.Windows.Forms.Label();
            this.tagEst = new System.Windows.Forms.Label();
            this.tagTabSize = new System.Windows.Forms.Label();
            this.tagDecimal = new System.Windows.Forms.Label();
            this.tagRumboAzi = new System.Windows.Forms.Label();
            this.tagLabelSize = new System.Windows.Forms.Label();
            this.btnSelPol = new System.Windows.Forms.Button();
            this.btnSelEst = new System.Windows.Forms.Button();
            this.btnSelPV = new System.Windows.Forms.Button();
            this.btnInsCC = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.fieldEst = new System.Windows.Forms.NumericUpDown();
            this.fieldCCSize = new System.Windows.Forms.NumericUpDown();
            this.fieldDecimal = new System.Windows.Forms.NumericUpDown();
            this.fieldLabelSize = new System.Windows.Forms.NumericUpDown();
            this.fieldRumAzi = new System.Windows.Forms.ComboBox();
            this.enableLabels = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.fieldEst)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldCCSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldDecimal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldLabelSize)).BeginInit();
            this.SuspendLayout();
            // 
            // tagStep1
            // 
            this.tagStep1.AutoSize = true;
            this.tagStep1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.tagStep1.Location = new System.Drawing.Point(15, 15);
            this.tagStep1.Name = "tagStep1";
            this.tagStep1.TabIndex = 0;
            this.tagStep1.Text = "Paso 1";
            // 
            // tagStep2
            // 
            this.tagStep2.AutoSize = true;
            this.tagStep2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.tagStep2.Location = new System.Drawing.Point(15, 55);
            this.tagStep2.Name = "tagStep2";
            this.tagStep2.TabIndex = 1;
            this.tagStep2.Text = "Paso 2";
            // 
            // tagStep3
            // 
            this.tagStep3.AutoSize = true;
            this.tagStep3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.tagStep3.Location = new System.Drawing.Point(15, 95);
            this.tagStep3.Name = "tagStep3";
            this.tagStep3.TabIndex = 2;
            this.tagStep3.Text = "Paso 3";
            // 
            // tagEst
            // 
            this.tagEst.AutoSize = true;
            this.tagEst.Location = new System.Drawing.Point(15, 135);
            this.tagEst.Name = "tagEst";
            this.tagEst.TabIndex = 3;
            this.tagEst.Text = "Est. inicial";
            // 
            // tagTabSize
            // 
            this.tagTabSize.AutoSize = true;
            this.tagTabSize.Location = new System.Drawing.Point(15, 165);
            this.tagTabSize.Name = "tagTabSize";
            this.tagTabSize.TabIndex = 4;
            this.tagTabSize.Text = "Tamaño del texto";
            // 
            // tagDecimal
            // 
            this.tagDecimal.AutoSize = true;
            this.tagDecimal.Location = new System.Drawing.Point(15, 195);
            this.tagDecimal.Name = "tagDecimal";
            this.tagDecimal.TabIndex = 5;
            this.tagDecimal.Text = "Decimales";
            // 
            // tagRumboAzi
            // 
            this.tagRumboAzi.AutoSize = true;
            this.tagRumboAzi.Location = new System.Drawing.Point(15, 225);
            this.tagRumboAzi.Name = "tagRumboAzi";
            this.tagRumboAzi.TabIndex = 6;
            this.tagRumboAzi.Text = "Mostrar como";
            // 
            // tagLabelSize
            // 
            this.tagLabelSize.AutoSize = true;
            this.tagLabelSize.Location = new System.Drawing.Point(15, 285);
            this.tagLabelSize.Name = "tagLabelSize";
            this.tagLabelSize.TabIndex = 7;
            this.tagLabelSize.Text = "Tamaño de texto";
            // 
            // btnSelPol
            // 
            this.btnSelPol.Location = new System.Drawing.Point(250, 10);
            this.btnSelPol.Name = "btnSelPol";
            this.btnSelPol.Size = new System.Drawing.Size(105, 30);
            this.btnSelPol.TabIndex = 8;
            this.btnSelPol.Text = "Seleccionar";
            this.btnSelPol.UseVisualStyleBackColor = true;
            this.btnSelPol.Click += new System.EventHandler(this.btnSelPol_Click);
            // 
            // btnSelEst
            // 
            this.btnSelEst.Location = new System.Drawing.Point(250, 50);
            this.btnSelEst.Name = "btnSelEst";
            this.btnSelEst.Size = new System.Drawing.Size(105, 30);
            this.btnSelEst.TabIndex = 9;
            this.btnSelEst.Text = "Est.Inicial";
            this.btnSelEst.UseVisualStyleBackColor = true;
            this.btnSelEst.Click += new System.EventHandler(this.btnSelEst_Click);
            // 
            // btnSelPV
            // 
            this.btnSelPV.Location = new System.Drawing.Point(250, 90);
            this.btnSelPV.Name = "btnSelPV";
            this.btnSelPV.Size = new System.Drawing.Size(105, 30);
            this.btnSelPV.TabIndex = 10;
            this.btnSelPV.Text = "Extensión 1";
            this.btnSelPV.UseVisualStyleBackColor = true;
            this.btnSelPV.Click += new System.EventHandler(this.btnSelPV_Click);
            // 
            // btnInsCC
            // 
            this.btnInsCC.Location = new System.Drawing.Point(140, 320);
            this.btnInsCC.Name = "btnInsCC";
            this.btnInsCC.Size = new System.Drawing.Size(105, 30);
            this.btnInsCC.TabIndex = 11;
            this.btnInsCC.Text = "Insertar Tabla";
            this.btnInsCC.UseVisualStyleBackColor = true;
            this.btnInsCC.Click += new System.EventHandler(this.btnInsCC_Click);
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(250, 320);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(105, 30);
            this.btnClose.TabIndex = 12;
            this.btnClose.Text = "Finalizar";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // fieldEst
            // 
            this.fieldEst.Location = new System.Drawing.Point(250, 133);
            this.fieldEst.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.fieldEst.Minimum = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.fieldEst.Name = "fieldEst";
            this.fieldEst.Size = new System.Drawing.Size(105, 20);
            this.fieldEst.TabIndex = 13;
            this.fieldEst.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            // 
            // fieldCCSize
            // 
            this.fieldCCSize.Location = new System.Drawing.Point(250, 163);
            this.fieldCCSize.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.fieldCCSize.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.fieldCCSize.Name = "fieldCCSize";
            this.fieldCCSize.Size = new System.Drawing.Size(105, 20);
            this.fieldCCSize.TabIndex = 14;
            this.fieldCCSize.Value = new decimal(new int[] {
            2,
            0,
            0,
            0});
            // 
            // fieldDecimal
            // 
            this.fieldDecimal.Location = new System.Drawing.Point(250, 193);
            this.fieldDecimal.Maximum = new decimal(new int[] {
            8,
            0,
            0,
            0});
            this.fieldDecimal.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.fieldDecimal.Name = "fieldDecimal";
            this.fieldDecimal.Size = new System.Drawing.Size(105, 20);
            this.fieldDecimal.TabIndex = 15;
            this.fieldDecimal.Value = new decimal(new int[] {
            2,
            0,
            0,
            0});
            // 
            // fieldLabelSize
            // 
            this.fieldLabelSize.DecimalPlaces = 2;
            this.fieldLabelSize.Location = new System.Drawing.Point(250, 283);
            this.fieldLabelSize.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.fieldLabelSize.Minimum = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.fieldLabelSize.Name = "fieldLabelSize";
            this.fieldLabelSize.Size = new System.Drawing.Size(105, 20);
            this.fieldLabelSize.TabIndex = 16;
            this.fieldLabelSize.Value = new decimal(new int[] {
            2,
            0,
            0,
            0});
            // 
            // fieldRumAzi
            // 
            this.fieldRumAzi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.fieldRumAzi.FormattingEnabled = true;
            this.fieldRumAzi.Location = new System.Drawing.Point(250, 223);
            this.fieldRumAzi.Name = "fieldRumAzi";
            this.fieldRumAzi.Size = new System.Drawing.Size(105, 21);
            this.fieldRumAzi.TabIndex = 17;
            // 
            // enableLabels
            // 
            this.enableLabels.AutoSize = true;
            this.enableLabels.Location = new System.Drawing.Point(15, 255);
            this.enableLabels.Name = "enableLabels";
            this.enableLabels.TabIndex = 18;
            this.enableLabels.Text = "Mostrar";
            this.enableLabels.UseVisualStyleBackColor = true;
            // 
            // CC_Dialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(370, 362);
            this.Controls.Add(this.tagStep1);
            this.Controls.Add(this.tagStep2);
            this.Controls.Add(this.tagStep3);
            this.Controls.Add(this.tagEst);
            this.Controls.Add(this.tagTabSize);
            this.Controls.Add(this.tagDecimal);
            this.Controls.Add(this.tagRumboAzi);
            this.Controls.Add(this.tagLabelSize);
            this.Controls.Add(this.btnSelPol);
            this.Controls.Add(this.btnSelEst);
            this.Controls.Add(this.btnSelPV);
            this.Controls.Add(this.btnInsCC);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.fieldEst);
            this.Controls.Add(this.fieldCCSize);
            this.Controls.Add(this.fieldDecimal);
            this.Controls.Add(this.fieldLabelSize);
            this.Controls.Add(this.fieldRumAzi);
            this.Controls.Add(this.enableLabels);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CC_Dialog";
            this.Text = "CC_Dialog";
            this.Load += new System.EventHandler(this.CC_Dialog_Load);
            ((System.ComponentModel.ISupportInitialize)(this.fieldEst)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldCCSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldDecimal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fieldLabelSize)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label tagStep1;
        private System.Windows.Forms.Label tagStep2;
        private System.Windows.Forms.Label tagStep3;
        private System.Windows.Forms.Label tagEst;
        private System.Windows.Forms.Label tagTabSize;
        private System.Windows.Forms.Label tagDecimal;
        private System.Windows.Forms.Label tagRumboAzi;
        private System.Windows.Forms.Label tagLabelSize;
        private System.Windows.Forms.Button btnSelPol;
        private System.Windows.Forms.Button btnSelEst;
        private System.Windows.Forms.Button btnSelPV;
        private System.Windows.Forms.Button btnInsCC;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.NumericUpDown fieldEst;
        private System.Windows.Forms.NumericUpDown fieldCCSize;
        private System.Windows.Forms.NumericUpDown fieldDecimal;
        private System.Windows.Forms.NumericUpDown fieldLabelSize;
        private System.Windows.Forms.ComboBox fieldRumAzi;
        private System.Windows.Forms.CheckBox enableLabels;
    }
}
