namespace Rendatix.MtConnect.FormEditNcInfo
{
    partial class cFormEditNcInfo
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を、破棄しない場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(cFormEditNcInfo));
            this.Tbox_Id = new System.Windows.Forms.TextBox();
            this.Lbl_Id = new System.Windows.Forms.Label();
            this.Tbox_IpPortNum = new System.Windows.Forms.TextBox();
            this.Lbl_IpPortNum = new System.Windows.Forms.Label();
            this.Lbl_NameOrIpAddress = new System.Windows.Forms.Label();
            this.Tbox_NameOrIpAddress = new System.Windows.Forms.TextBox();
            this.Chkbox_Enable = new System.Windows.Forms.CheckBox();
            this.Btn_Cancel = new System.Windows.Forms.Button();
            this.Btn_Save = new System.Windows.Forms.Button();
            this.Lbl_CncSeries = new System.Windows.Forms.Label();
            this.Cbox_CncSeries = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // Tbox_Id
            // 
            resources.ApplyResources(this.Tbox_Id, "Tbox_Id");
            this.Tbox_Id.Name = "Tbox_Id";
            // 
            // Lbl_Id
            // 
            resources.ApplyResources(this.Lbl_Id, "Lbl_Id");
            this.Lbl_Id.Name = "Lbl_Id";
            // 
            // Tbox_IpPortNum
            // 
            resources.ApplyResources(this.Tbox_IpPortNum, "Tbox_IpPortNum");
            this.Tbox_IpPortNum.Name = "Tbox_IpPortNum";
            // 
            // Lbl_IpPortNum
            // 
            resources.ApplyResources(this.Lbl_IpPortNum, "Lbl_IpPortNum");
            this.Lbl_IpPortNum.Name = "Lbl_IpPortNum";
            // 
            // Lbl_NameOrIpAddress
            // 
            resources.ApplyResources(this.Lbl_NameOrIpAddress, "Lbl_NameOrIpAddress");
            this.Lbl_NameOrIpAddress.Name = "Lbl_NameOrIpAddress";
            // 
            // Tbox_NameOrIpAddress
            // 
            resources.ApplyResources(this.Tbox_NameOrIpAddress, "Tbox_NameOrIpAddress");
            this.Tbox_NameOrIpAddress.Name = "Tbox_NameOrIpAddress";
            // 
            // Chkbox_Enable
            // 
            resources.ApplyResources(this.Chkbox_Enable, "Chkbox_Enable");
            this.Chkbox_Enable.Name = "Chkbox_Enable";
            this.Chkbox_Enable.UseVisualStyleBackColor = true;
            // 
            // Btn_Cancel
            // 
            resources.ApplyResources(this.Btn_Cancel, "Btn_Cancel");
            this.Btn_Cancel.Name = "Btn_Cancel";
            this.Btn_Cancel.UseVisualStyleBackColor = true;
            this.Btn_Cancel.Click += new System.EventHandler(this.Btn_Cancel_Click);
            // 
            // Btn_Save
            // 
            resources.ApplyResources(this.Btn_Save, "Btn_Save");
            this.Btn_Save.Name = "Btn_Save";
            this.Btn_Save.UseVisualStyleBackColor = true;
            this.Btn_Save.Click += new System.EventHandler(this.Btn_Save_Click);
            // 
            // Lbl_CncSeries
            // 
            resources.ApplyResources(this.Lbl_CncSeries, "Lbl_CncSeries");
            this.Lbl_CncSeries.Name = "Lbl_CncSeries";
            // 
            // Cbox_CncSeries
            // 
            resources.ApplyResources(this.Cbox_CncSeries, "Cbox_CncSeries");
            this.Cbox_CncSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Cbox_CncSeries.FormattingEnabled = true;
            this.Cbox_CncSeries.Name = "Cbox_CncSeries";
            // 
            // cFormEditNcInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.Cbox_CncSeries);
            this.Controls.Add(this.Lbl_CncSeries);
            this.Controls.Add(this.Btn_Cancel);
            this.Controls.Add(this.Btn_Save);
            this.Controls.Add(this.Chkbox_Enable);
            this.Controls.Add(this.Tbox_IpPortNum);
            this.Controls.Add(this.Lbl_IpPortNum);
            this.Controls.Add(this.Lbl_NameOrIpAddress);
            this.Controls.Add(this.Tbox_NameOrIpAddress);
            this.Controls.Add(this.Tbox_Id);
            this.Controls.Add(this.Lbl_Id);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "cFormEditNcInfo";
            this.Shown += new System.EventHandler(this.FormSettingsNcInfo_Shown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TextBox Tbox_Id;
        private System.Windows.Forms.Label Lbl_Id;
        private System.Windows.Forms.TextBox Tbox_IpPortNum;
        private System.Windows.Forms.Label Lbl_IpPortNum;
        private System.Windows.Forms.Label Lbl_NameOrIpAddress;
        private System.Windows.Forms.TextBox Tbox_NameOrIpAddress;
        private System.Windows.Forms.CheckBox Chkbox_Enable;
        private System.Windows.Forms.Button Btn_Cancel;
        private System.Windows.Forms.Button Btn_Save;
        private System.Windows.Forms.Label Lbl_CncSeries;
        private System.Windows.Forms.ComboBox Cbox_CncSeries;
    }
}
