namespace StationLauncher
{
    partial class MainForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.btnRemoteSettingTool = new System.Windows.Forms.Button();
            this.btnESLoggerLight = new System.Windows.Forms.Button();
            this.btnSDViewerES = new System.Windows.Forms.Button();
            this.btnEnervyViewer = new System.Windows.Forms.Button();
            this.btnWaveInspireES = new System.Windows.Forms.Button();
            this.SuspendLayout();
            //
            // btnRemoteSettingTool
            //
            this.btnRemoteSettingTool.Location = new System.Drawing.Point(12, 12);
            this.btnRemoteSettingTool.Name = "btnRemoteSettingTool";
            this.btnRemoteSettingTool.Size = new System.Drawing.Size(280, 40);
            this.btnRemoteSettingTool.TabIndex = 0;
            this.btnRemoteSettingTool.Tag = StationLauncher.Const.ToolName.RemoteSettingTool;
            resources.ApplyResources(this.btnRemoteSettingTool, "btnRemoteSettingTool");
            this.btnRemoteSettingTool.Click += new System.EventHandler(this.btnTool_Click);
            //
            // btnESLoggerLight
            //
            this.btnESLoggerLight.Location = new System.Drawing.Point(12, 58);
            this.btnESLoggerLight.Name = "btnESLoggerLight";
            this.btnESLoggerLight.Size = new System.Drawing.Size(280, 40);
            this.btnESLoggerLight.TabIndex = 1;
            this.btnESLoggerLight.Tag = StationLauncher.Const.ToolName.ESLoggerLight;
            resources.ApplyResources(this.btnESLoggerLight, "btnESLoggerLight");
            this.btnESLoggerLight.Click += new System.EventHandler(this.btnTool_Click);
            //
            // btnSDViewerES
            //
            this.btnSDViewerES.Location = new System.Drawing.Point(12, 104);
            this.btnSDViewerES.Name = "btnSDViewerES";
            this.btnSDViewerES.Size = new System.Drawing.Size(280, 40);
            this.btnSDViewerES.TabIndex = 2;
            this.btnSDViewerES.Tag = StationLauncher.Const.ToolName.SDViewerES;
            resources.ApplyResources(this.btnSDViewerES, "btnSDViewerES");
            this.btnSDViewerES.Click += new System.EventHandler(this.btnTool_Click);
            //
            // btnEnervyViewer
            //
            this.btnEnervyViewer.Location = new System.Drawing.Point(12, 150);
            this.btnEnervyViewer.Name = "btnEnervyViewer";
            this.btnEnervyViewer.Size = new System.Drawing.Size(280, 40);
            this.btnEnervyViewer.TabIndex = 3;
            this.btnEnervyViewer.Tag = StationLauncher.Const.ToolName.EnervyViewer;
            resources.ApplyResources(this.btnEnervyViewer, "btnEnervyViewer");
            this.btnEnervyViewer.Click += new System.EventHandler(this.btnTool_Click);
            //
            // btnWaveInspireES
            //
            this.btnWaveInspireES.Location = new System.Drawing.Point(12, 196);
            this.btnWaveInspireES.Name = "btnWaveInspireES";
            this.btnWaveInspireES.Size = new System.Drawing.Size(280, 40);
            this.btnWaveInspireES.TabIndex = 4;
            this.btnWaveInspireES.Tag = StationLauncher.Const.ToolName.WaveInspireES;
            resources.ApplyResources(this.btnWaveInspireES, "btnWaveInspireES");
            this.btnWaveInspireES.Click += new System.EventHandler(this.btnTool_Click);
            //
            // MainForm
            //
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(304, 242);
            this.Controls.Add(this.btnRemoteSettingTool);
            this.Controls.Add(this.btnESLoggerLight);
            this.Controls.Add(this.btnSDViewerES);
            this.Controls.Add(this.btnEnervyViewer);
            this.Controls.Add(this.btnWaveInspireES);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button btnRemoteSettingTool;
        private System.Windows.Forms.Button btnESLoggerLight;
        private System.Windows.Forms.Button btnSDViewerES;
        private System.Windows.Forms.Button btnEnervyViewer;
        private System.Windows.Forms.Button btnWaveInspireES;
    }
}
