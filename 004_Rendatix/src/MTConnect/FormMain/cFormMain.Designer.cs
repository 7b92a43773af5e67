namespace Rendatix.MtConnect.FormMain
{
    partial class cFormMain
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(cFormMain));
            this.FlwLayoutPnl_NcList = new System.Windows.Forms.FlowLayoutPanel();
            this.LV_NcStatus = new System.Windows.Forms.ListView();
            this.columnHeader1 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader2 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader3 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader4 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader5 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader6 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.Btn_Stop = new System.Windows.Forms.Button();
            this.Btn_Start = new System.Windows.Forms.Button();
            this.Btn_Settings = new System.Windows.Forms.Button();
            this.Btn_Info = new System.Windows.Forms.Button();
            this.FlwLayoutPnl_CmdBtn = new System.Windows.Forms.FlowLayoutPanel();
            this.FlwLayoutPnl_Base = new System.Windows.Forms.FlowLayoutPanel();
            this.Tmr_SampleStartTrig = new System.Windows.Forms.Timer(this.components);
            this.FlwLayoutPnl_NcList.SuspendLayout();
            this.FlwLayoutPnl_CmdBtn.SuspendLayout();
            this.FlwLayoutPnl_Base.SuspendLayout();
            this.SuspendLayout();
            // 
            // FlwLayoutPnl_NcList
            // 
            this.FlwLayoutPnl_NcList.Controls.Add(this.LV_NcStatus);
            resources.ApplyResources(this.FlwLayoutPnl_NcList, "FlwLayoutPnl_NcList");
            this.FlwLayoutPnl_NcList.Name = "FlwLayoutPnl_NcList";
            // 
            // LV_NcStatus
            // 
            this.LV_NcStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.LV_NcStatus.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6});
            this.LV_NcStatus.FullRowSelect = true;
            resources.ApplyResources(this.LV_NcStatus, "LV_NcStatus");
            this.LV_NcStatus.Name = "LV_NcStatus";
            this.LV_NcStatus.UseCompatibleStateImageBehavior = false;
            this.LV_NcStatus.View = System.Windows.Forms.View.Details;
            this.LV_NcStatus.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.LV_NcStatus_ItemSelectionChanged);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // Btn_Stop
            // 
            resources.ApplyResources(this.Btn_Stop, "Btn_Stop");
            this.Btn_Stop.Name = "Btn_Stop";
            this.Btn_Stop.UseVisualStyleBackColor = true;
            this.Btn_Stop.Click += new System.EventHandler(this.Btn_Stop_Click);
            // 
            // Btn_Start
            // 
            resources.ApplyResources(this.Btn_Start, "Btn_Start");
            this.Btn_Start.Name = "Btn_Start";
            this.Btn_Start.UseVisualStyleBackColor = true;
            this.Btn_Start.Click += new System.EventHandler(this.Btn_Start_Click);
            // 
            // Btn_Settings
            // 
            resources.ApplyResources(this.Btn_Settings, "Btn_Settings");
            this.Btn_Settings.Name = "Btn_Settings";
            this.Btn_Settings.UseVisualStyleBackColor = true;
            this.Btn_Settings.Click += new System.EventHandler(this.Btn_Settings_Click);
            // 
            // Btn_Info
            // 
            resources.ApplyResources(this.Btn_Info, "Btn_Info");
            this.Btn_Info.Name = "Btn_Info";
            this.Btn_Info.UseVisualStyleBackColor = true;
            this.Btn_Info.Click += new System.EventHandler(this.Btn_Info_Click);
            // 
            // FlwLayoutPnl_CmdBtn
            // 
            this.FlwLayoutPnl_CmdBtn.Controls.Add(this.Btn_Info);
            this.FlwLayoutPnl_CmdBtn.Controls.Add(this.Btn_Settings);
            this.FlwLayoutPnl_CmdBtn.Controls.Add(this.Btn_Start);
            this.FlwLayoutPnl_CmdBtn.Controls.Add(this.Btn_Stop);
            resources.ApplyResources(this.FlwLayoutPnl_CmdBtn, "FlwLayoutPnl_CmdBtn");
            this.FlwLayoutPnl_CmdBtn.Name = "FlwLayoutPnl_CmdBtn";
            // 
            // FlwLayoutPnl_Base
            // 
            this.FlwLayoutPnl_Base.Controls.Add(this.FlwLayoutPnl_NcList);
            this.FlwLayoutPnl_Base.Controls.Add(this.FlwLayoutPnl_CmdBtn);
            resources.ApplyResources(this.FlwLayoutPnl_Base, "FlwLayoutPnl_Base");
            this.FlwLayoutPnl_Base.Name = "FlwLayoutPnl_Base";
            // 
            // Tmr_SampleStartTrig
            // 
            this.Tmr_SampleStartTrig.Tick += new System.EventHandler(this.Tmr_SampleStartTrig_Tick);
            // 
            // cFormMain
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.FlwLayoutPnl_Base);
            this.Name = "cFormMain";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.cFormMain_FormClosing);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.cFormMain_Paint);
            this.FlwLayoutPnl_NcList.ResumeLayout(false);
            this.FlwLayoutPnl_CmdBtn.ResumeLayout(false);
            this.FlwLayoutPnl_Base.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.FlowLayoutPanel FlwLayoutPnl_NcList;
        private System.Windows.Forms.Button Btn_Stop;
        private System.Windows.Forms.Button Btn_Start;
        private System.Windows.Forms.Button Btn_Settings;
        private System.Windows.Forms.Button Btn_Info;
        private System.Windows.Forms.FlowLayoutPanel FlwLayoutPnl_CmdBtn;
        private System.Windows.Forms.FlowLayoutPanel FlwLayoutPnl_Base;
        private System.Windows.Forms.ListView LV_NcStatus;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.Timer Tmr_SampleStartTrig;
    }
}
