namespace Rendatix.MtConnect.FormSettings
{
    partial class cFormSettings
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
            this.GrpBox_NcList = new System.Windows.Forms.GroupBox();
            this.LV_NcInfo = new System.Windows.Forms.ListView();
            this.columnHeader1 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader2 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader3 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader4 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.columnHeader5 = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.Btn_Add = new System.Windows.Forms.Button();
            this.Btn_AddCopy = new System.Windows.Forms.Button();
            this.Btn_Edit = new System.Windows.Forms.Button();
            this.Btn_Delete = new System.Windows.Forms.Button();
            this.Btn_Up = new System.Windows.Forms.Button();
            this.Btn_Down = new System.Windows.Forms.Button();
            this.GrpBox_System = new System.Windows.Forms.GroupBox();
            this.Chkbox_AgentEnable = new System.Windows.Forms.CheckBox();
            this.Lbl_AgentMode = new System.Windows.Forms.Label();
            this.Cbox_AgentMode = new System.Windows.Forms.ComboBox();
            this.Lbl_AgentStartIpPortNum = new System.Windows.Forms.Label();
            this.Tbox_AgentStartIpPortNum = new System.Windows.Forms.TextBox();
            this.Lbl_AdapterStartIpPortNum = new System.Windows.Forms.Label();
            this.Tbox_AdapterStartIpPortNum = new System.Windows.Forms.TextBox();
            this.Lbl_NcSamplingMinInterval = new System.Windows.Forms.Label();
            this.Tbox_NcSamplingMinInterval = new System.Windows.Forms.TextBox();
            this.Lbl_Unit = new System.Windows.Forms.Label();
            this.Cbox_Unit = new System.Windows.Forms.ComboBox();
            this.TabCtrl_DataItem = new System.Windows.Forms.TabControl();
            this.TabPage_Macro = new System.Windows.Forms.TabPage();
            this.Clbox_Macro = new System.Windows.Forms.CheckedListBox();
            this.TabPage_MRelay = new System.Windows.Forms.TabPage();
            this.Clbox_MRelay = new System.Windows.Forms.CheckedListBox();
            this.TabPage_DRegister = new System.Windows.Forms.TabPage();
            this.Clbox_DRegister = new System.Windows.Forms.CheckedListBox();
            this.Btn_Save = new System.Windows.Forms.Button();
            this.Btn_Cancel = new System.Windows.Forms.Button();
            this.GrpBox_NcList.SuspendLayout();
            this.GrpBox_System.SuspendLayout();
            this.TabCtrl_DataItem.SuspendLayout();
            this.TabPage_Macro.SuspendLayout();
            this.TabPage_MRelay.SuspendLayout();
            this.TabPage_DRegister.SuspendLayout();
            this.SuspendLayout();
            // 
            // GrpBox_NcList
            // 
            this.GrpBox_NcList.Controls.Add(this.LV_NcInfo);
            this.GrpBox_NcList.Controls.Add(this.Btn_Add);
            this.GrpBox_NcList.Controls.Add(this.Btn_AddCopy);
            this.GrpBox_NcList.Controls.Add(this.Btn_Edit);
            this.GrpBox_NcList.Controls.Add(this.Btn_Delete);
            this.GrpBox_NcList.Controls.Add(this.Btn_Up);
            this.GrpBox_NcList.Controls.Add(this.Btn_Down);
            this.GrpBox_NcList.Location = new System.Drawing.Point(12, 12);
            this.GrpBox_NcList.Name = "GrpBox_NcList";
            this.GrpBox_NcList.Size = new System.Drawing.Size(736, 222);
            this.GrpBox_NcList.TabIndex = 0;
            this.GrpBox_NcList.TabStop = false;
            this.GrpBox_NcList.Text = "NC list";
            // 
            // LV_NcInfo
            // 
            this.LV_NcInfo.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5});
            this.LV_NcInfo.FullRowSelect = true;
            this.LV_NcInfo.HideSelection = false;
            this.LV_NcInfo.Location = new System.Drawing.Point(10, 20);
            this.LV_NcInfo.MultiSelect = false;
            this.LV_NcInfo.Name = "LV_NcInfo";
            this.LV_NcInfo.Size = new System.Drawing.Size(600, 190);
            this.LV_NcInfo.TabIndex = 0;
            this.LV_NcInfo.UseCompatibleStateImageBehavior = false;
            this.LV_NcInfo.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Id";
            this.columnHeader1.Width = 140;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Enable";
            this.columnHeader2.Width = 50;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Name or IP address";
            this.columnHeader3.Width = 200;
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "Port number";
            this.columnHeader4.Width = 90;
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "CNC series";
            this.columnHeader5.Width = 100;
            // 
            // Btn_Add
            // 
            this.Btn_Add.Location = new System.Drawing.Point(620, 20);
            this.Btn_Add.Name = "Btn_Add";
            this.Btn_Add.Size = new System.Drawing.Size(106, 26);
            this.Btn_Add.TabIndex = 1;
            this.Btn_Add.Text = "Add";
            this.Btn_Add.UseVisualStyleBackColor = true;
            this.Btn_Add.Click += new System.EventHandler(this.Btn_Add_Click);
            // 
            // Btn_AddCopy
            // 
            this.Btn_AddCopy.Location = new System.Drawing.Point(620, 52);
            this.Btn_AddCopy.Name = "Btn_AddCopy";
            this.Btn_AddCopy.Size = new System.Drawing.Size(106, 26);
            this.Btn_AddCopy.TabIndex = 2;
            this.Btn_AddCopy.Text = "Add copy";
            this.Btn_AddCopy.UseVisualStyleBackColor = true;
            this.Btn_AddCopy.Click += new System.EventHandler(this.Btn_AddCopy_Click);
            // 
            // Btn_Edit
            // 
            this.Btn_Edit.Location = new System.Drawing.Point(620, 84);
            this.Btn_Edit.Name = "Btn_Edit";
            this.Btn_Edit.Size = new System.Drawing.Size(106, 26);
            this.Btn_Edit.TabIndex = 3;
            this.Btn_Edit.Text = "Edit";
            this.Btn_Edit.UseVisualStyleBackColor = true;
            this.Btn_Edit.Click += new System.EventHandler(this.Btn_Edit_Click);
            // 
            // Btn_Delete
            // 
            this.Btn_Delete.Location = new System.Drawing.Point(620, 116);
            this.Btn_Delete.Name = "Btn_Delete";
            this.Btn_Delete.Size = new System.Drawing.Size(106, 26);
            this.Btn_Delete.TabIndex = 4;
            this.Btn_Delete.Text = "Delete";
            this.Btn_Delete.UseVisualStyleBackColor = true;
            this.Btn_Delete.Click += new System.EventHandler(this.Btn_Delete_Click);
            // 
            // Btn_Up
            // 
            this.Btn_Up.Location = new System.Drawing.Point(620, 148);
            this.Btn_Up.Name = "Btn_Up";
            this.Btn_Up.Size = new System.Drawing.Size(106, 26);
            this.Btn_Up.TabIndex = 5;
            this.Btn_Up.Text = "Up";
            this.Btn_Up.UseVisualStyleBackColor = true;
            this.Btn_Up.Click += new System.EventHandler(this.Btn_Up_Click);
            // 
            // Btn_Down
            // 
            this.Btn_Down.Location = new System.Drawing.Point(620, 180);
            this.Btn_Down.Name = "Btn_Down";
            this.Btn_Down.Size = new System.Drawing.Size(106, 26);
            this.Btn_Down.TabIndex = 6;
            this.Btn_Down.Text = "Down";
            this.Btn_Down.UseVisualStyleBackColor = true;
            this.Btn_Down.Click += new System.EventHandler(this.Btn_Down_Click);
            // 
            // GrpBox_System
            // 
            this.GrpBox_System.Controls.Add(this.Chkbox_AgentEnable);
            this.GrpBox_System.Controls.Add(this.Lbl_AgentMode);
            this.GrpBox_System.Controls.Add(this.Cbox_AgentMode);
            this.GrpBox_System.Controls.Add(this.Lbl_AgentStartIpPortNum);
            this.GrpBox_System.Controls.Add(this.Tbox_AgentStartIpPortNum);
            this.GrpBox_System.Controls.Add(this.Lbl_AdapterStartIpPortNum);
            this.GrpBox_System.Controls.Add(this.Tbox_AdapterStartIpPortNum);
            this.GrpBox_System.Controls.Add(this.Lbl_NcSamplingMinInterval);
            this.GrpBox_System.Controls.Add(this.Tbox_NcSamplingMinInterval);
            this.GrpBox_System.Controls.Add(this.Lbl_Unit);
            this.GrpBox_System.Controls.Add(this.Cbox_Unit);
            this.GrpBox_System.Location = new System.Drawing.Point(12, 242);
            this.GrpBox_System.Name = "GrpBox_System";
            this.GrpBox_System.Size = new System.Drawing.Size(360, 250);
            this.GrpBox_System.TabIndex = 1;
            this.GrpBox_System.TabStop = false;
            this.GrpBox_System.Text = "System";
            // 
            // Chkbox_AgentEnable
            // 
            this.Chkbox_AgentEnable.AutoSize = true;
            this.Chkbox_AgentEnable.Location = new System.Drawing.Point(15, 24);
            this.Chkbox_AgentEnable.Name = "Chkbox_AgentEnable";
            this.Chkbox_AgentEnable.TabIndex = 0;
            this.Chkbox_AgentEnable.Text = "Agent enable";
            this.Chkbox_AgentEnable.UseVisualStyleBackColor = true;
            // 
            // Lbl_AgentMode
            // 
            this.Lbl_AgentMode.AutoSize = true;
            this.Lbl_AgentMode.Location = new System.Drawing.Point(15, 62);
            this.Lbl_AgentMode.Name = "Lbl_AgentMode";
            this.Lbl_AgentMode.Text = "Agent mode";
            // 
            // Cbox_AgentMode
            // 
            this.Cbox_AgentMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Cbox_AgentMode.FormattingEnabled = true;
            this.Cbox_AgentMode.Location = new System.Drawing.Point(200, 58);
            this.Cbox_AgentMode.Name = "Cbox_AgentMode";
            this.Cbox_AgentMode.Size = new System.Drawing.Size(140, 20);
            this.Cbox_AgentMode.TabIndex = 1;
            // 
            // Lbl_AgentStartIpPortNum
            // 
            this.Lbl_AgentStartIpPortNum.AutoSize = true;
            this.Lbl_AgentStartIpPortNum.Location = new System.Drawing.Point(15, 98);
            this.Lbl_AgentStartIpPortNum.Name = "Lbl_AgentStartIpPortNum";
            this.Lbl_AgentStartIpPortNum.Text = "Agent start port";
            // 
            // Tbox_AgentStartIpPortNum
            // 
            this.Tbox_AgentStartIpPortNum.Location = new System.Drawing.Point(200, 94);
            this.Tbox_AgentStartIpPortNum.Name = "Tbox_AgentStartIpPortNum";
            this.Tbox_AgentStartIpPortNum.Size = new System.Drawing.Size(140, 19);
            this.Tbox_AgentStartIpPortNum.TabIndex = 2;
            // 
            // Lbl_AdapterStartIpPortNum
            // 
            this.Lbl_AdapterStartIpPortNum.AutoSize = true;
            this.Lbl_AdapterStartIpPortNum.Location = new System.Drawing.Point(15, 134);
            this.Lbl_AdapterStartIpPortNum.Name = "Lbl_AdapterStartIpPortNum";
            this.Lbl_AdapterStartIpPortNum.Text = "Adapter start port";
            // 
            // Tbox_AdapterStartIpPortNum
            // 
            this.Tbox_AdapterStartIpPortNum.Location = new System.Drawing.Point(200, 130);
            this.Tbox_AdapterStartIpPortNum.Name = "Tbox_AdapterStartIpPortNum";
            this.Tbox_AdapterStartIpPortNum.Size = new System.Drawing.Size(140, 19);
            this.Tbox_AdapterStartIpPortNum.TabIndex = 3;
            // 
            // Lbl_NcSamplingMinInterval
            // 
            this.Lbl_NcSamplingMinInterval.AutoSize = true;
            this.Lbl_NcSamplingMinInterval.Location = new System.Drawing.Point(15, 170);
            this.Lbl_NcSamplingMinInterval.Name = "Lbl_NcSamplingMinInterval";
            this.Lbl_NcSamplingMinInterval.Text = "Min. sampling interval (ms)";
            // 
            // Tbox_NcSamplingMinInterval
            // 
            this.Tbox_NcSamplingMinInterval.Location = new System.Drawing.Point(200, 166);
            this.Tbox_NcSamplingMinInterval.Name = "Tbox_NcSamplingMinInterval";
            this.Tbox_NcSamplingMinInterval.Size = new System.Drawing.Size(140, 19);
            this.Tbox_NcSamplingMinInterval.TabIndex = 4;
            // 
            // Lbl_Unit
            // 
            this.Lbl_Unit.AutoSize = true;
            this.Lbl_Unit.Location = new System.Drawing.Point(15, 206);
            this.Lbl_Unit.Name = "Lbl_Unit";
            this.Lbl_Unit.Text = "Unit";
            // 
            // Cbox_Unit
            // 
            this.Cbox_Unit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Cbox_Unit.FormattingEnabled = true;
            this.Cbox_Unit.Location = new System.Drawing.Point(200, 202);
            this.Cbox_Unit.Name = "Cbox_Unit";
            this.Cbox_Unit.Size = new System.Drawing.Size(140, 20);
            this.Cbox_Unit.TabIndex = 5;
            // 
            // TabCtrl_DataItem
            // 
            this.TabCtrl_DataItem.Controls.Add(this.TabPage_Macro);
            this.TabCtrl_DataItem.Controls.Add(this.TabPage_MRelay);
            this.TabCtrl_DataItem.Controls.Add(this.TabPage_DRegister);
            this.TabCtrl_DataItem.Location = new System.Drawing.Point(384, 248);
            this.TabCtrl_DataItem.Name = "TabCtrl_DataItem";
            this.TabCtrl_DataItem.SelectedIndex = 0;
            this.TabCtrl_DataItem.Size = new System.Drawing.Size(364, 244);
            this.TabCtrl_DataItem.TabIndex = 2;
            // 
            // TabPage_Macro
            // 
            this.TabPage_Macro.Controls.Add(this.Clbox_Macro);
            this.TabPage_Macro.Name = "TabPage_Macro";
            this.TabPage_Macro.Text = "Macro";
            this.TabPage_Macro.UseVisualStyleBackColor = true;
            // 
            // Clbox_Macro
            // 
            this.Clbox_Macro.CheckOnClick = true;
            this.Clbox_Macro.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Clbox_Macro.FormattingEnabled = true;
            this.Clbox_Macro.Name = "Clbox_Macro";
            this.Clbox_Macro.TabIndex = 0;
            // 
            // TabPage_MRelay
            // 
            this.TabPage_MRelay.Controls.Add(this.Clbox_MRelay);
            this.TabPage_MRelay.Name = "TabPage_MRelay";
            this.TabPage_MRelay.Text = "M relay";
            this.TabPage_MRelay.UseVisualStyleBackColor = true;
            // 
            // Clbox_MRelay
            // 
            this.Clbox_MRelay.CheckOnClick = true;
            this.Clbox_MRelay.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Clbox_MRelay.FormattingEnabled = true;
            this.Clbox_MRelay.Name = "Clbox_MRelay";
            this.Clbox_MRelay.TabIndex = 0;
            // 
            // TabPage_DRegister
            // 
            this.TabPage_DRegister.Controls.Add(this.Clbox_DRegister);
            this.TabPage_DRegister.Name = "TabPage_DRegister";
            this.TabPage_DRegister.Text = "D register";
            this.TabPage_DRegister.UseVisualStyleBackColor = true;
            // 
            // Clbox_DRegister
            // 
            this.Clbox_DRegister.CheckOnClick = true;
            this.Clbox_DRegister.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Clbox_DRegister.FormattingEnabled = true;
            this.Clbox_DRegister.Name = "Clbox_DRegister";
            this.Clbox_DRegister.TabIndex = 0;
            // 
            // Btn_Save
            // 
            this.Btn_Save.Location = new System.Drawing.Point(540, 504);
            this.Btn_Save.Name = "Btn_Save";
            this.Btn_Save.Size = new System.Drawing.Size(100, 30);
            this.Btn_Save.TabIndex = 3;
            this.Btn_Save.Text = "Save";
            this.Btn_Save.UseVisualStyleBackColor = true;
            this.Btn_Save.Click += new System.EventHandler(this.Btn_Save_Click);
            // 
            // Btn_Cancel
            // 
            this.Btn_Cancel.Location = new System.Drawing.Point(648, 504);
            this.Btn_Cancel.Name = "Btn_Cancel";
            this.Btn_Cancel.Size = new System.Drawing.Size(100, 30);
            this.Btn_Cancel.TabIndex = 4;
            this.Btn_Cancel.Text = "Cancel";
            this.Btn_Cancel.UseVisualStyleBackColor = true;
            this.Btn_Cancel.Click += new System.EventHandler(this.Btn_Cancel_Click);
            // 
            // cFormSettings
            // 
            this.ControlBox = false;
            this.Controls.Add(this.GrpBox_NcList);
            this.Controls.Add(this.GrpBox_System);
            this.Controls.Add(this.TabCtrl_DataItem);
            this.Controls.Add(this.Btn_Save);
            this.Controls.Add(this.Btn_Cancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            // Text before ClientSize: a form without a control box gets its caption only with a
            // text, and the caption taken later would come out of the client area.
            this.Text = "Settings";
            this.ClientSize = new System.Drawing.Size(760, 546);
            this.Name = "cFormSettings";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.GrpBox_NcList.ResumeLayout(false);
            this.GrpBox_System.ResumeLayout(false);
            this.GrpBox_System.PerformLayout();
            this.TabPage_Macro.ResumeLayout(false);
            this.TabPage_MRelay.ResumeLayout(false);
            this.TabPage_DRegister.ResumeLayout(false);
            this.TabCtrl_DataItem.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox GrpBox_NcList;
        private System.Windows.Forms.ListView LV_NcInfo;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.Button Btn_Add;
        private System.Windows.Forms.Button Btn_AddCopy;
        private System.Windows.Forms.Button Btn_Edit;
        private System.Windows.Forms.Button Btn_Delete;
        private System.Windows.Forms.Button Btn_Up;
        private System.Windows.Forms.Button Btn_Down;
        private System.Windows.Forms.GroupBox GrpBox_System;
        private System.Windows.Forms.CheckBox Chkbox_AgentEnable;
        private System.Windows.Forms.Label Lbl_AgentMode;
        private System.Windows.Forms.ComboBox Cbox_AgentMode;
        private System.Windows.Forms.Label Lbl_AgentStartIpPortNum;
        private System.Windows.Forms.TextBox Tbox_AgentStartIpPortNum;
        private System.Windows.Forms.Label Lbl_AdapterStartIpPortNum;
        private System.Windows.Forms.TextBox Tbox_AdapterStartIpPortNum;
        private System.Windows.Forms.Label Lbl_NcSamplingMinInterval;
        private System.Windows.Forms.TextBox Tbox_NcSamplingMinInterval;
        private System.Windows.Forms.Label Lbl_Unit;
        private System.Windows.Forms.ComboBox Cbox_Unit;
        private System.Windows.Forms.TabControl TabCtrl_DataItem;
        private System.Windows.Forms.TabPage TabPage_Macro;
        private System.Windows.Forms.CheckedListBox Clbox_Macro;
        private System.Windows.Forms.TabPage TabPage_MRelay;
        private System.Windows.Forms.CheckedListBox Clbox_MRelay;
        private System.Windows.Forms.TabPage TabPage_DRegister;
        private System.Windows.Forms.CheckedListBox Clbox_DRegister;
        private System.Windows.Forms.Button Btn_Save;
        private System.Windows.Forms.Button Btn_Cancel;
    }
}
