namespace Rendatix.MtConnect.FormDialog
{
    partial class cFormDialog
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(cFormDialog));
            this.Btn_D = new System.Windows.Forms.Button();
            this.PictBox_Symbol = new System.Windows.Forms.PictureBox();
            this.Btn_C = new System.Windows.Forms.Button();
            this.Btn_B = new System.Windows.Forms.Button();
            this.Btn_A = new System.Windows.Forms.Button();
            this.Lbl_Dummy = new System.Windows.Forms.Label();
            this.RTBox_Msg = new System.Windows.Forms.RichTextBox();
            this.FlowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.PictBox_Symbol)).BeginInit();
            this.FlowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // Btn_D
            // 
            resources.ApplyResources(this.Btn_D, "Btn_D");
            this.Btn_D.Name = "Btn_D";
            this.Btn_D.UseVisualStyleBackColor = true;
            this.Btn_D.Click += new System.EventHandler(this.Btn_D_Click);
            // 
            // PictBox_Symbol
            // 
            resources.ApplyResources(this.PictBox_Symbol, "PictBox_Symbol");
            this.PictBox_Symbol.Name = "PictBox_Symbol";
            this.PictBox_Symbol.TabStop = false;
            // 
            // Btn_C
            // 
            resources.ApplyResources(this.Btn_C, "Btn_C");
            this.Btn_C.Name = "Btn_C";
            this.Btn_C.UseVisualStyleBackColor = true;
            this.Btn_C.Click += new System.EventHandler(this.Btn_C_Click);
            // 
            // Btn_B
            // 
            resources.ApplyResources(this.Btn_B, "Btn_B");
            this.Btn_B.Name = "Btn_B";
            this.Btn_B.UseVisualStyleBackColor = true;
            this.Btn_B.Click += new System.EventHandler(this.Btn_B_Click);
            // 
            // Btn_A
            // 
            resources.ApplyResources(this.Btn_A, "Btn_A");
            this.Btn_A.Name = "Btn_A";
            this.Btn_A.UseVisualStyleBackColor = true;
            this.Btn_A.Click += new System.EventHandler(this.Btn_A_Click);
            // 
            // Lbl_Dummy
            // 
            resources.ApplyResources(this.Lbl_Dummy, "Lbl_Dummy");
            this.Lbl_Dummy.Name = "Lbl_Dummy";
            // 
            // RTBox_Msg
            // 
            resources.ApplyResources(this.RTBox_Msg, "RTBox_Msg");
            this.RTBox_Msg.BackColor = System.Drawing.SystemColors.Control;
            this.RTBox_Msg.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.RTBox_Msg.Name = "RTBox_Msg";
            this.RTBox_Msg.ReadOnly = true;
            this.RTBox_Msg.TabStop = false;
            // 
            // FlowLayoutPanel1
            // 
            resources.ApplyResources(this.FlowLayoutPanel1, "FlowLayoutPanel1");
            this.FlowLayoutPanel1.Controls.Add(this.Btn_D);
            this.FlowLayoutPanel1.Controls.Add(this.Btn_C);
            this.FlowLayoutPanel1.Controls.Add(this.Btn_B);
            this.FlowLayoutPanel1.Controls.Add(this.Btn_A);
            this.FlowLayoutPanel1.Name = "FlowLayoutPanel1";
            // 
            // cFormDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.PictBox_Symbol);
            this.Controls.Add(this.Lbl_Dummy);
            this.Controls.Add(this.RTBox_Msg);
            this.Controls.Add(this.FlowLayoutPanel1);
            this.Name = "cFormDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Shown += new System.EventHandler(this.cFormDialog_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.PictBox_Symbol)).EndInit();
            this.FlowLayoutPanel1.ResumeLayout(false);
            this.FlowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Button Btn_D;
        private System.Windows.Forms.PictureBox PictBox_Symbol;
        private System.Windows.Forms.Button Btn_C;
        private System.Windows.Forms.Button Btn_B;
        private System.Windows.Forms.Button Btn_A;
        private System.Windows.Forms.Label Lbl_Dummy;
        private System.Windows.Forms.RichTextBox RTBox_Msg;
        private System.Windows.Forms.FlowLayoutPanel FlowLayoutPanel1;
    }
}
