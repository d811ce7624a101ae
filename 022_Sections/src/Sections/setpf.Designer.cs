namespace Sections
{
    partial class Setpf
    {
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Setpf));
            this.LSbox2 = new System.Windows.Forms.ListBox();
            this.label1 = new System.Windows.Forms.Label();
            this.okbtn = new System.Windows.Forms.Button();
            this.btnselALG = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.LSbox1 = new System.Windows.Forms.ListBox();
            this.label3 = new System.Windows.Forms.Label();
            this.btnSelSecs = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // LSbox2
            // 
            this.LSbox2.FormattingEnabled = true;
            resources.ApplyResources(this.LSbox2, "LSbox2");
            this.LSbox2.Name = "LSbox2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // okbtn
            // 
            resources.ApplyResources(this.okbtn, "okbtn");
            this.okbtn.Name = "okbtn";
            this.okbtn.UseVisualStyleBackColor = true;
            this.okbtn.Click += new System.EventHandler(this.okbtn_Click);
            // 
            // btnselALG
            // 
            this.btnselALG.BackColor = System.Drawing.SystemColors.Info;
            resources.ApplyResources(this.btnselALG, "btnselALG");
            this.btnselALG.Name = "btnselALG";
            this.btnselALG.UseVisualStyleBackColor = false;
            this.btnselALG.Click += new System.EventHandler(this.btnselALG_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // comboBox1
            // 
            this.comboBox1.AllowDrop = true;
            this.comboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.comboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.comboBox1.BackColor = System.Drawing.SystemColors.Window;
            this.comboBox1.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox1, "comboBox1");
            this.comboBox1.Name = "comboBox1";
            this.comboBox1.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
            // 
            // LSbox1
            // 
            this.LSbox1.FormattingEnabled = true;
            resources.ApplyResources(this.LSbox1, "LSbox1");
            this.LSbox1.Name = "LSbox1";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // btnSelSecs
            // 
            resources.ApplyResources(this.btnSelSecs, "btnSelSecs");
            this.btnSelSecs.Name = "btnSelSecs";
            this.btnSelSecs.UseVisualStyleBackColor = true;
            this.btnSelSecs.Click += new System.EventHandler(this.btnSelSecs_Click);
            // 
            // Setpf
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.btnSelSecs);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.LSbox1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.btnselALG);
            this.Controls.Add(this.comboBox1);
            this.Controls.Add(this.okbtn);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.LSbox2);
            this.Name = "Setpf";
            this.Load += new System.EventHandler(this.Setpf_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ListBox LSbox2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button okbtn;
        private System.Windows.Forms.Button btnselALG;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox comboBox1;
        private System.Windows.Forms.ListBox LSbox1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button btnSelSecs;
    }
}
