namespace ESRemoteUtility
{
    partial class MainForm
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Windows Form デザイナで生成されたコード
        /// </summary>
        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.tsmiFile = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiSaveSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiLoadSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiExit = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConnectionSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiAutoTimeAdjustment = new System.Windows.Forms.ToolStripMenuItem();
            this.btnExit = new System.Windows.Forms.Button();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolStripProgressBar1 = new System.Windows.Forms.ToolStripProgressBar();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.tabParameterSetting = new System.Windows.Forms.TabPage();
            this.btnReadSettings = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.set_no = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_deviceName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_serialNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_ipAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_measurementCycle = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsMeasurementCycle = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiMeasurementCycle1s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle2s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle5s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle10s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle20s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle30s = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle1min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle2min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle5min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle10min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle20min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle30min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementCycle60min = new System.Windows.Forms.ToolStripMenuItem();
            this.set_alarm1UpperLimit = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_alarm1LowerLimit = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_alarm2UpperLimit = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_alarm2LowerLimit = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_recordingMode = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsRecordingMode = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiRecordingModeContinue = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiRecordingModeRing = new System.Windows.Forms.ToolStripMenuItem();
            this.set_measurementMode = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsMeasurementMode = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiMeasurementModeNormal = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementModeMaximum = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementModeMinimum = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementModeAverage = new System.Windows.Forms.ToolStripMenuItem();
            this.set_alarmHold = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsOnOff = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiOff = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiOn = new System.Windows.Forms.ToolStripMenuItem();
            this.set_sleepScreenDisplay = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.set_recRecoveryAtStartup = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.set_integrationReset = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsIntegrationReset = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiIntegrationResetOff = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiIntegrationReset30min = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiIntegrationReset1h = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiIntegrationReset24h = new System.Windows.Forms.ToolStripMenuItem();
            this.set_feeCo2Equivalent = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_conversionUnit = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsConversionUnit = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiConversionUnitJPY = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConversionUnitUSD = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConversionUnitEUR = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConversionUnitCNY = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConversionUnitKRW = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiConversionUnitCO2 = new System.Windows.Forms.ToolStripMenuItem();
            this.set_noOfConnectedPowerSensorsMonitors = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_unitNoOffset = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_noOfChannelsUsed = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsNoOfChannelsUsed = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiNoOfChannelsUsed1CH = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiNoOfChannelsUsed2CH = new System.Windows.Forms.ToolStripMenuItem();
            this.tmsiNoOfChannelsUsed3CH = new System.Windows.Forms.ToolStripMenuItem();
            this.set_applicableCircuit = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsApplicableCircuit = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiApplicableCircuit1P2 = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiApplicableCircuit1P3 = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiApplicableCircuit3P3 = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiApplicableCircuit3P4 = new System.Windows.Forms.ToolStripMenuItem();
            this.set_dedicatedCtType = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsDedicatedCtType = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiDedicatedCtType5A = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDedicatedCtType50A = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDedicatedCtType100A = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiDedicatedCtType200A = new System.Windows.Forms.ToolStripMenuItem();
            this.set_measurementTargetVoltage = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_powerFactor = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_frequency = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsFrequency = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiFrequency50Hz = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiFrequency60Hz = new System.Windows.Forms.ToolStripMenuItem();
            this.set_ratedPrimarySideCurrentValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_lowCutCurrentRatio = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_measurementRange = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsMeasurementRange = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiMeasurementRangeNormal = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiMeasurementRangeAuto = new System.Windows.Forms.ToolStripMenuItem();
            this.set_startTrigger = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsStartTrigger = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiStartTriggerOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiStartTriggerSpecifyTime = new System.Windows.Forms.ToolStripMenuItem();
            this.set_endTrigger = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.cmsEndTrigger = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiEndTriggerOFF = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEndTriggerSpecifyTime = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEndTriggerElapsedTime = new System.Windows.Forms.ToolStripMenuItem();
            this.set_startTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_endTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.set_elapsedTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnWriteSettings = new System.Windows.Forms.Button();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabRemoteExec = new System.Windows.Forms.TabPage();
            this.cmbMode = new System.Windows.Forms.ComboBox();
            this.lblMode = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.cmbCommand = new System.Windows.Forms.ComboBox();
            this.btnCancelAll = new System.Windows.Forms.Button();
            this.btnSend = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.btnUpdateStatus = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.dataGridView2 = new System.Windows.Forms.DataGridView();
            this.target = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ope_no = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_deviceName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_serialNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_ipAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_status = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_errorStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_recordedDataCount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_alarmStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ope_checkTimeLag = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.menuStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.tabParameterSetting.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.cmsMeasurementCycle.SuspendLayout();
            this.cmsRecordingMode.SuspendLayout();
            this.cmsMeasurementMode.SuspendLayout();
            this.cmsOnOff.SuspendLayout();
            this.cmsIntegrationReset.SuspendLayout();
            this.cmsConversionUnit.SuspendLayout();
            this.cmsNoOfChannelsUsed.SuspendLayout();
            this.cmsApplicableCircuit.SuspendLayout();
            this.cmsDedicatedCtType.SuspendLayout();
            this.cmsFrequency.SuspendLayout();
            this.cmsMeasurementRange.SuspendLayout();
            this.cmsStartTrigger.SuspendLayout();
            this.cmsEndTrigger.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabRemoteExec.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).BeginInit();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            resources.ApplyResources(this.menuStrip1, "menuStrip1");
            this.menuStrip1.BackColor = System.Drawing.SystemColors.Control;
            this.menuStrip1.BackgroundImage = null;
            this.menuStrip1.Font = null;
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiFile,
            this.tsmiSettings});
            this.menuStrip1.Name = "menuStrip1";
            // 
            // tsmiFile
            // 
            resources.ApplyResources(this.tsmiFile, "tsmiFile");
            this.tsmiFile.BackgroundImage = null;
            this.tsmiFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiSaveSettings,
            this.tsmiLoadSettings,
            this.tsmiExit});
            this.tsmiFile.Name = "tsmiFile";
            this.tsmiFile.ShortcutKeyDisplayString = null;
            // 
            // tsmiSaveSettings
            // 
            resources.ApplyResources(this.tsmiSaveSettings, "tsmiSaveSettings");
            this.tsmiSaveSettings.BackgroundImage = null;
            this.tsmiSaveSettings.Name = "tsmiSaveSettings";
            this.tsmiSaveSettings.ShortcutKeyDisplayString = null;
            this.tsmiSaveSettings.Click += new System.EventHandler(this.tsmiSaveSettings_Click);
            // 
            // tsmiLoadSettings
            // 
            resources.ApplyResources(this.tsmiLoadSettings, "tsmiLoadSettings");
            this.tsmiLoadSettings.BackgroundImage = null;
            this.tsmiLoadSettings.Name = "tsmiLoadSettings";
            this.tsmiLoadSettings.ShortcutKeyDisplayString = null;
            this.tsmiLoadSettings.Click += new System.EventHandler(this.tsmiLoadSettings_Click);
            // 
            // tsmiExit
            // 
            resources.ApplyResources(this.tsmiExit, "tsmiExit");
            this.tsmiExit.BackgroundImage = null;
            this.tsmiExit.Name = "tsmiExit";
            this.tsmiExit.ShortcutKeyDisplayString = null;
            this.tsmiExit.Click += new System.EventHandler(this.tsmiExit_Click);
            // 
            // tsmiSettings
            // 
            resources.ApplyResources(this.tsmiSettings, "tsmiSettings");
            this.tsmiSettings.BackgroundImage = null;
            this.tsmiSettings.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiConnectionSettings,
            this.tsmiAutoTimeAdjustment});
            this.tsmiSettings.Name = "tsmiSettings";
            this.tsmiSettings.ShortcutKeyDisplayString = null;
            // 
            // tsmiConnectionSettings
            // 
            resources.ApplyResources(this.tsmiConnectionSettings, "tsmiConnectionSettings");
            this.tsmiConnectionSettings.BackgroundImage = null;
            this.tsmiConnectionSettings.Name = "tsmiConnectionSettings";
            this.tsmiConnectionSettings.ShortcutKeyDisplayString = null;
            this.tsmiConnectionSettings.Click += new System.EventHandler(this.tsmiConnectionSettings_Click);
            // 
            // tsmiAutoTimeAdjustment
            // 
            resources.ApplyResources(this.tsmiAutoTimeAdjustment, "tsmiAutoTimeAdjustment");
            this.tsmiAutoTimeAdjustment.BackgroundImage = null;
            this.tsmiAutoTimeAdjustment.CheckOnClick = true;
            this.tsmiAutoTimeAdjustment.Name = "tsmiAutoTimeAdjustment";
            this.tsmiAutoTimeAdjustment.ShortcutKeyDisplayString = null;
            // 
            // btnExit
            // 
            resources.ApplyResources(this.btnExit, "btnExit");
            this.btnExit.BackgroundImage = null;
            this.btnExit.Font = null;
            this.btnExit.Name = "btnExit";
            this.btnExit.UseVisualStyleBackColor = true;
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // statusStrip1
            // 
            resources.ApplyResources(this.statusStrip1, "statusStrip1");
            this.statusStrip1.BackgroundImage = null;
            this.statusStrip1.Font = null;
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripProgressBar1,
            this.toolStripStatusLabel1});
            this.statusStrip1.Name = "statusStrip1";
            // 
            // toolStripProgressBar1
            // 
            resources.ApplyResources(this.toolStripProgressBar1, "toolStripProgressBar1");
            this.toolStripProgressBar1.Name = "toolStripProgressBar1";
            this.toolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            // 
            // toolStripStatusLabel1
            // 
            resources.ApplyResources(this.toolStripStatusLabel1, "toolStripStatusLabel1");
            this.toolStripStatusLabel1.BackgroundImage = null;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            resources.ApplyResources(this.openFileDialog1, "openFileDialog1");
            // 
            // saveFileDialog1
            // 
            resources.ApplyResources(this.saveFileDialog1, "saveFileDialog1");
            // 
            // tabParameterSetting
            // 
            resources.ApplyResources(this.tabParameterSetting, TAB_PARAMETER);
            this.tabParameterSetting.BackColor = System.Drawing.Color.Transparent;
            this.tabParameterSetting.BackgroundImage = null;
            this.tabParameterSetting.Controls.Add(this.btnReadSettings);
            this.tabParameterSetting.Controls.Add(this.label1);
            this.tabParameterSetting.Controls.Add(this.dataGridView1);
            this.tabParameterSetting.Controls.Add(this.btnWriteSettings);
            this.tabParameterSetting.Font = null;
            this.tabParameterSetting.Name = TAB_PARAMETER;
            this.tabParameterSetting.UseVisualStyleBackColor = true;
            // 
            // btnReadSettings
            // 
            resources.ApplyResources(this.btnReadSettings, "btnReadSettings");
            this.btnReadSettings.BackgroundImage = null;
            this.btnReadSettings.Font = null;
            this.btnReadSettings.Name = "btnReadSettings";
            this.btnReadSettings.UseVisualStyleBackColor = true;
            this.btnReadSettings.Click += new System.EventHandler(this.btnReadSettings_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Font = null;
            this.label1.Name = "label1";
            // 
            // dataGridView1
            // 
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeColumns = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundImage = null;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.set_no,
            this.set_deviceName,
            this.set_serialNo,
            this.set_ipAddress,
            this.set_measurementCycle,
            this.set_alarm1UpperLimit,
            this.set_alarm1LowerLimit,
            this.set_alarm2UpperLimit,
            this.set_alarm2LowerLimit,
            this.set_recordingMode,
            this.set_measurementMode,
            this.set_alarmHold,
            this.set_sleepScreenDisplay,
            this.set_recRecoveryAtStartup,
            this.set_integrationReset,
            this.set_feeCo2Equivalent,
            this.set_conversionUnit,
            this.set_noOfConnectedPowerSensorsMonitors,
            this.set_unitNoOffset,
            this.set_noOfChannelsUsed,
            this.set_applicableCircuit,
            this.set_dedicatedCtType,
            this.set_measurementTargetVoltage,
            this.set_powerFactor,
            this.set_frequency,
            this.set_ratedPrimarySideCurrentValue,
            this.set_lowCutCurrentRatio,
            this.set_measurementRange,
            this.set_startTrigger,
            this.set_endTrigger,
            this.set_startTime,
            this.set_endTime,
            this.set_elapsedTime});
            this.dataGridView1.Font = null;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.RowTemplate.Height = 21;
            this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dataGridView1.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellValueChanged);
            this.dataGridView1.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dataGridView1_CellBeginEdit);
            this.dataGridView1.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView1_CellMouseDown);
            this.dataGridView1.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dataGridView1_CellFormatting);
            this.dataGridView1.VisibleChanged += new System.EventHandler(this.dataGridView1_VisibleChanged);
            // 
            // set_no
            // 
            this.set_no.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.set_no.DataPropertyName = "No";
            this.set_no.Frozen = true;
            resources.ApplyResources(this.set_no, "set_no");
            this.set_no.Name = "set_no";
            this.set_no.ReadOnly = true;
            this.set_no.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_deviceName
            // 
            this.set_deviceName.DataPropertyName = "Device_Name";
            this.set_deviceName.Frozen = true;
            resources.ApplyResources(this.set_deviceName, "set_deviceName");
            this.set_deviceName.Name = "set_deviceName";
            this.set_deviceName.ReadOnly = true;
            this.set_deviceName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_serialNo
            // 
            this.set_serialNo.DataPropertyName = "Serial_No";
            this.set_serialNo.Frozen = true;
            resources.ApplyResources(this.set_serialNo, "set_serialNo");
            this.set_serialNo.Name = "set_serialNo";
            this.set_serialNo.ReadOnly = true;
            this.set_serialNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_ipAddress
            // 
            this.set_ipAddress.DataPropertyName = "IP_Address";
            this.set_ipAddress.Frozen = true;
            resources.ApplyResources(this.set_ipAddress, "set_ipAddress");
            this.set_ipAddress.Name = "set_ipAddress";
            this.set_ipAddress.ReadOnly = true;
            this.set_ipAddress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_measurementCycle
            // 
            this.set_measurementCycle.ContextMenuStrip = this.cmsMeasurementCycle;
            this.set_measurementCycle.DataPropertyName = "Measurement_Cycle";
            this.set_measurementCycle.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_measurementCycle, "set_measurementCycle");
            this.set_measurementCycle.Items.AddRange(new object[] {
            "1秒",
            "2秒",
            "5秒",
            "10秒",
            "20秒",
            "30秒",
            "1分",
            "2分",
            "5分",
            "10分",
            "20分",
            "30分",
            "60分"});
            this.set_measurementCycle.Name = "set_measurementCycle";
            this.set_measurementCycle.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsMeasurementCycle
            // 
            this.cmsMeasurementCycle.AccessibleDescription = null;
            this.cmsMeasurementCycle.AccessibleName = null;
            resources.ApplyResources(this.cmsMeasurementCycle, "cmsMeasurementCycle");
            this.cmsMeasurementCycle.BackgroundImage = null;
            this.cmsMeasurementCycle.Font = null;
            this.cmsMeasurementCycle.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiMeasurementCycle1s,
            this.tsmiMeasurementCycle2s,
            this.tsmiMeasurementCycle5s,
            this.tsmiMeasurementCycle10s,
            this.tsmiMeasurementCycle20s,
            this.tsmiMeasurementCycle30s,
            this.tsmiMeasurementCycle1min,
            this.tsmiMeasurementCycle2min,
            this.tsmiMeasurementCycle5min,
            this.tsmiMeasurementCycle10min,
            this.tsmiMeasurementCycle20min,
            this.tsmiMeasurementCycle30min,
            this.tsmiMeasurementCycle60min});
            this.cmsMeasurementCycle.Name = "cmsCycle";
            this.cmsMeasurementCycle.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsMeasurementCycle_ItemClicked);
            // 
            // tsmiMeasurementCycle1s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle1s, "tsmiMeasurementCycle1s");
            this.tsmiMeasurementCycle1s.BackgroundImage = null;
            this.tsmiMeasurementCycle1s.Name = "tsmiMeasurementCycle1s";
            this.tsmiMeasurementCycle1s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle2s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle2s, "tsmiMeasurementCycle2s");
            this.tsmiMeasurementCycle2s.BackgroundImage = null;
            this.tsmiMeasurementCycle2s.Name = "tsmiMeasurementCycle2s";
            this.tsmiMeasurementCycle2s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle5s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle5s, "tsmiMeasurementCycle5s");
            this.tsmiMeasurementCycle5s.BackgroundImage = null;
            this.tsmiMeasurementCycle5s.Name = "tsmiMeasurementCycle5s";
            this.tsmiMeasurementCycle5s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle10s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle10s, "tsmiMeasurementCycle10s");
            this.tsmiMeasurementCycle10s.BackgroundImage = null;
            this.tsmiMeasurementCycle10s.Name = "tsmiMeasurementCycle10s";
            this.tsmiMeasurementCycle10s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle20s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle20s, "tsmiMeasurementCycle20s");
            this.tsmiMeasurementCycle20s.BackgroundImage = null;
            this.tsmiMeasurementCycle20s.Name = "tsmiMeasurementCycle20s";
            this.tsmiMeasurementCycle20s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle30s
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle30s, "tsmiMeasurementCycle30s");
            this.tsmiMeasurementCycle30s.BackgroundImage = null;
            this.tsmiMeasurementCycle30s.Name = "tsmiMeasurementCycle30s";
            this.tsmiMeasurementCycle30s.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle1min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle1min, "tsmiMeasurementCycle1min");
            this.tsmiMeasurementCycle1min.BackgroundImage = null;
            this.tsmiMeasurementCycle1min.Name = "tsmiMeasurementCycle1min";
            this.tsmiMeasurementCycle1min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle2min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle2min, "tsmiMeasurementCycle2min");
            this.tsmiMeasurementCycle2min.BackgroundImage = null;
            this.tsmiMeasurementCycle2min.Name = "tsmiMeasurementCycle2min";
            this.tsmiMeasurementCycle2min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle5min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle5min, "tsmiMeasurementCycle5min");
            this.tsmiMeasurementCycle5min.BackgroundImage = null;
            this.tsmiMeasurementCycle5min.Name = "tsmiMeasurementCycle5min";
            this.tsmiMeasurementCycle5min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle10min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle10min, "tsmiMeasurementCycle10min");
            this.tsmiMeasurementCycle10min.BackgroundImage = null;
            this.tsmiMeasurementCycle10min.Name = "tsmiMeasurementCycle10min";
            this.tsmiMeasurementCycle10min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle20min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle20min, "tsmiMeasurementCycle20min");
            this.tsmiMeasurementCycle20min.BackgroundImage = null;
            this.tsmiMeasurementCycle20min.Name = "tsmiMeasurementCycle20min";
            this.tsmiMeasurementCycle20min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle30min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle30min, "tsmiMeasurementCycle30min");
            this.tsmiMeasurementCycle30min.BackgroundImage = null;
            this.tsmiMeasurementCycle30min.Name = "tsmiMeasurementCycle30min";
            this.tsmiMeasurementCycle30min.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementCycle60min
            // 
            resources.ApplyResources(this.tsmiMeasurementCycle60min, "tsmiMeasurementCycle60min");
            this.tsmiMeasurementCycle60min.BackgroundImage = null;
            this.tsmiMeasurementCycle60min.Name = "tsmiMeasurementCycle60min";
            this.tsmiMeasurementCycle60min.ShortcutKeyDisplayString = null;
            // 
            // set_alarm1UpperLimit
            // 
            this.set_alarm1UpperLimit.DataPropertyName = "Alarm1_Upper_Limit";
            resources.ApplyResources(this.set_alarm1UpperLimit, "set_alarm1UpperLimit");
            this.set_alarm1UpperLimit.Name = "set_alarm1UpperLimit";
            this.set_alarm1UpperLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_alarm1LowerLimit
            // 
            this.set_alarm1LowerLimit.DataPropertyName = "Alarm1_Lower_Limit";
            resources.ApplyResources(this.set_alarm1LowerLimit, "set_alarm1LowerLimit");
            this.set_alarm1LowerLimit.Name = "set_alarm1LowerLimit";
            this.set_alarm1LowerLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_alarm2UpperLimit
            // 
            this.set_alarm2UpperLimit.DataPropertyName = "Alarm2_Upper_Limit";
            resources.ApplyResources(this.set_alarm2UpperLimit, "set_alarm2UpperLimit");
            this.set_alarm2UpperLimit.Name = "set_alarm2UpperLimit";
            this.set_alarm2UpperLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_alarm2LowerLimit
            // 
            this.set_alarm2LowerLimit.DataPropertyName = "Alarm2_Lower_Limit";
            resources.ApplyResources(this.set_alarm2LowerLimit, "set_alarm2LowerLimit");
            this.set_alarm2LowerLimit.Name = "set_alarm2LowerLimit";
            this.set_alarm2LowerLimit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_recordingMode
            // 
            this.set_recordingMode.ContextMenuStrip = this.cmsRecordingMode;
            this.set_recordingMode.DataPropertyName = "Recording_Mode";
            this.set_recordingMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_recordingMode, "set_recordingMode");
            this.set_recordingMode.Items.AddRange(new object[] {
            "CONTINUE",
            "RING"});
            this.set_recordingMode.Name = "set_recordingMode";
            this.set_recordingMode.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsRecordingMode
            // 
            this.cmsRecordingMode.AccessibleDescription = null;
            this.cmsRecordingMode.AccessibleName = null;
            resources.ApplyResources(this.cmsRecordingMode, "cmsRecordingMode");
            this.cmsRecordingMode.BackgroundImage = null;
            this.cmsRecordingMode.Font = null;
            this.cmsRecordingMode.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiRecordingModeContinue,
            this.tsmiRecordingModeRing});
            this.cmsRecordingMode.Name = "cmsRecMode";
            this.cmsRecordingMode.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsRecordingMode_ItemClicked);
            // 
            // tsmiRecordingModeContinue
            // 
            resources.ApplyResources(this.tsmiRecordingModeContinue, "tsmiRecordingModeContinue");
            this.tsmiRecordingModeContinue.BackgroundImage = null;
            this.tsmiRecordingModeContinue.Name = "tsmiRecordingModeContinue";
            this.tsmiRecordingModeContinue.ShortcutKeyDisplayString = null;
            // 
            // tsmiRecordingModeRing
            // 
            resources.ApplyResources(this.tsmiRecordingModeRing, "tsmiRecordingModeRing");
            this.tsmiRecordingModeRing.BackgroundImage = null;
            this.tsmiRecordingModeRing.Name = "tsmiRecordingModeRing";
            this.tsmiRecordingModeRing.ShortcutKeyDisplayString = null;
            // 
            // set_measurementMode
            // 
            this.set_measurementMode.ContextMenuStrip = this.cmsMeasurementMode;
            this.set_measurementMode.DataPropertyName = "Measurement_Mode";
            this.set_measurementMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_measurementMode, "set_measurementMode");
            this.set_measurementMode.Items.AddRange(new object[] {
            "通常",
            "最大値",
            "最小値",
            "平均値"});
            this.set_measurementMode.Name = "set_measurementMode";
            this.set_measurementMode.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsMeasurementMode
            // 
            this.cmsMeasurementMode.AccessibleDescription = null;
            this.cmsMeasurementMode.AccessibleName = null;
            resources.ApplyResources(this.cmsMeasurementMode, "cmsMeasurementMode");
            this.cmsMeasurementMode.BackgroundImage = null;
            this.cmsMeasurementMode.Font = null;
            this.cmsMeasurementMode.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiMeasurementModeNormal,
            this.tsmiMeasurementModeMaximum,
            this.tsmiMeasurementModeMinimum,
            this.tsmiMeasurementModeAverage});
            this.cmsMeasurementMode.Name = "contextMenuStrip1";
            this.cmsMeasurementMode.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsMeasurementMode_ItemClicked);
            // 
            // tsmiMeasurementModeNormal
            // 
            resources.ApplyResources(this.tsmiMeasurementModeNormal, "tsmiMeasurementModeNormal");
            this.tsmiMeasurementModeNormal.BackgroundImage = null;
            this.tsmiMeasurementModeNormal.Name = "tsmiMeasurementModeNormal";
            this.tsmiMeasurementModeNormal.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementModeMaximum
            // 
            resources.ApplyResources(this.tsmiMeasurementModeMaximum, "tsmiMeasurementModeMaximum");
            this.tsmiMeasurementModeMaximum.BackgroundImage = null;
            this.tsmiMeasurementModeMaximum.Name = "tsmiMeasurementModeMaximum";
            this.tsmiMeasurementModeMaximum.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementModeMinimum
            // 
            resources.ApplyResources(this.tsmiMeasurementModeMinimum, "tsmiMeasurementModeMinimum");
            this.tsmiMeasurementModeMinimum.BackgroundImage = null;
            this.tsmiMeasurementModeMinimum.Name = "tsmiMeasurementModeMinimum";
            this.tsmiMeasurementModeMinimum.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementModeAverage
            // 
            resources.ApplyResources(this.tsmiMeasurementModeAverage, "tsmiMeasurementModeAverage");
            this.tsmiMeasurementModeAverage.BackgroundImage = null;
            this.tsmiMeasurementModeAverage.Name = "tsmiMeasurementModeAverage";
            this.tsmiMeasurementModeAverage.ShortcutKeyDisplayString = null;
            // 
            // set_alarmHold
            // 
            this.set_alarmHold.ContextMenuStrip = this.cmsOnOff;
            this.set_alarmHold.DataPropertyName = "Alarm_Hold";
            this.set_alarmHold.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_alarmHold, "set_alarmHold");
            this.set_alarmHold.Items.AddRange(new object[] {
            "OFF",
            "ON"});
            this.set_alarmHold.Name = "set_alarmHold";
            this.set_alarmHold.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsOnOff
            // 
            this.cmsOnOff.AccessibleDescription = null;
            this.cmsOnOff.AccessibleName = null;
            resources.ApplyResources(this.cmsOnOff, "cmsOnOff");
            this.cmsOnOff.BackgroundImage = null;
            this.cmsOnOff.Font = null;
            this.cmsOnOff.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiOff,
            this.tsmiOn});
            this.cmsOnOff.Name = "cmsOnOff";
            this.cmsOnOff.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsOnOff_ItemClicked);
            // 
            // tsmiOff
            // 
            resources.ApplyResources(this.tsmiOff, "tsmiOff");
            this.tsmiOff.BackgroundImage = null;
            this.tsmiOff.Name = "tsmiOff";
            this.tsmiOff.ShortcutKeyDisplayString = null;
            // 
            // tsmiOn
            // 
            resources.ApplyResources(this.tsmiOn, "tsmiOn");
            this.tsmiOn.BackgroundImage = null;
            this.tsmiOn.Name = "tsmiOn";
            this.tsmiOn.ShortcutKeyDisplayString = null;
            // 
            // set_sleepScreenDisplay
            // 
            this.set_sleepScreenDisplay.ContextMenuStrip = this.cmsOnOff;
            this.set_sleepScreenDisplay.DataPropertyName = "Sleep_Screen_Display";
            this.set_sleepScreenDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_sleepScreenDisplay, "set_sleepScreenDisplay");
            this.set_sleepScreenDisplay.Items.AddRange(new object[] {
            "OFF",
            "ON"});
            this.set_sleepScreenDisplay.Name = "set_sleepScreenDisplay";
            this.set_sleepScreenDisplay.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // set_recRecoveryAtStartup
            // 
            this.set_recRecoveryAtStartup.ContextMenuStrip = this.cmsOnOff;
            this.set_recRecoveryAtStartup.DataPropertyName = "REC_Recovery_at_Startup";
            this.set_recRecoveryAtStartup.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_recRecoveryAtStartup, "set_recRecoveryAtStartup");
            this.set_recRecoveryAtStartup.Items.AddRange(new object[] {
            "OFF",
            "ON"});
            this.set_recRecoveryAtStartup.Name = "set_recRecoveryAtStartup";
            // 
            // set_integrationReset
            // 
            this.set_integrationReset.ContextMenuStrip = this.cmsIntegrationReset;
            this.set_integrationReset.DataPropertyName = "Integration_Reset";
            this.set_integrationReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_integrationReset, "set_integrationReset");
            this.set_integrationReset.Items.AddRange(new object[] {
            "OFF",
            "30m",
            "1h",
            "24h"});
            this.set_integrationReset.Name = "set_integrationReset";
            this.set_integrationReset.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsIntegrationReset
            // 
            this.cmsIntegrationReset.AccessibleDescription = null;
            this.cmsIntegrationReset.AccessibleName = null;
            resources.ApplyResources(this.cmsIntegrationReset, "cmsIntegrationReset");
            this.cmsIntegrationReset.BackgroundImage = null;
            this.cmsIntegrationReset.Font = null;
            this.cmsIntegrationReset.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiIntegrationResetOff,
            this.tsmiIntegrationReset30min,
            this.tsmiIntegrationReset1h,
            this.tsmiIntegrationReset24h});
            this.cmsIntegrationReset.Name = "cmsResetCycle";
            this.cmsIntegrationReset.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsIntegrationReset_ItemClicked);
            // 
            // tsmiIntegrationResetOff
            // 
            resources.ApplyResources(this.tsmiIntegrationResetOff, "tsmiIntegrationResetOff");
            this.tsmiIntegrationResetOff.BackgroundImage = null;
            this.tsmiIntegrationResetOff.Name = "tsmiIntegrationResetOff";
            this.tsmiIntegrationResetOff.ShortcutKeyDisplayString = null;
            // 
            // tsmiIntegrationReset30min
            // 
            resources.ApplyResources(this.tsmiIntegrationReset30min, "tsmiIntegrationReset30min");
            this.tsmiIntegrationReset30min.BackgroundImage = null;
            this.tsmiIntegrationReset30min.Name = "tsmiIntegrationReset30min";
            this.tsmiIntegrationReset30min.ShortcutKeyDisplayString = null;
            // 
            // tsmiIntegrationReset1h
            // 
            resources.ApplyResources(this.tsmiIntegrationReset1h, "tsmiIntegrationReset1h");
            this.tsmiIntegrationReset1h.BackgroundImage = null;
            this.tsmiIntegrationReset1h.Name = "tsmiIntegrationReset1h";
            this.tsmiIntegrationReset1h.ShortcutKeyDisplayString = null;
            // 
            // tsmiIntegrationReset24h
            // 
            resources.ApplyResources(this.tsmiIntegrationReset24h, "tsmiIntegrationReset24h");
            this.tsmiIntegrationReset24h.BackgroundImage = null;
            this.tsmiIntegrationReset24h.Name = "tsmiIntegrationReset24h";
            this.tsmiIntegrationReset24h.ShortcutKeyDisplayString = null;
            // 
            // set_feeCo2Equivalent
            // 
            this.set_feeCo2Equivalent.DataPropertyName = "Fee_CO2_equivalent";
            resources.ApplyResources(this.set_feeCo2Equivalent, "set_feeCo2Equivalent");
            this.set_feeCo2Equivalent.Name = "set_feeCo2Equivalent";
            this.set_feeCo2Equivalent.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_feeCo2Equivalent.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_conversionUnit
            // 
            this.set_conversionUnit.ContextMenuStrip = this.cmsConversionUnit;
            this.set_conversionUnit.DataPropertyName = "Conversion_Unit";
            this.set_conversionUnit.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_conversionUnit, "set_conversionUnit");
            this.set_conversionUnit.Items.AddRange(new object[] {
            "JPY",
            "USD",
            "EUR",
            "CNY",
            "KRW",
            "CO2"});
            this.set_conversionUnit.Name = "set_conversionUnit";
            this.set_conversionUnit.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsConversionUnit
            // 
            this.cmsConversionUnit.AccessibleDescription = null;
            this.cmsConversionUnit.AccessibleName = null;
            resources.ApplyResources(this.cmsConversionUnit, "cmsConversionUnit");
            this.cmsConversionUnit.BackgroundImage = null;
            this.cmsConversionUnit.Font = null;
            this.cmsConversionUnit.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiConversionUnitJPY,
            this.tsmiConversionUnitUSD,
            this.tsmiConversionUnitEUR,
            this.tsmiConversionUnitCNY,
            this.tsmiConversionUnitKRW,
            this.tsmiConversionUnitCO2});
            this.cmsConversionUnit.Name = "cmsConversionUnit";
            this.cmsConversionUnit.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsConversionUnit_ItemClicked);
            // 
            // tsmiConversionUnitJPY
            // 
            resources.ApplyResources(this.tsmiConversionUnitJPY, "tsmiConversionUnitJPY");
            this.tsmiConversionUnitJPY.BackgroundImage = null;
            this.tsmiConversionUnitJPY.Name = "tsmiConversionUnitJPY";
            this.tsmiConversionUnitJPY.ShortcutKeyDisplayString = null;
            // 
            // tsmiConversionUnitUSD
            // 
            resources.ApplyResources(this.tsmiConversionUnitUSD, "tsmiConversionUnitUSD");
            this.tsmiConversionUnitUSD.BackgroundImage = null;
            this.tsmiConversionUnitUSD.Name = "tsmiConversionUnitUSD";
            this.tsmiConversionUnitUSD.ShortcutKeyDisplayString = null;
            // 
            // tsmiConversionUnitEUR
            // 
            resources.ApplyResources(this.tsmiConversionUnitEUR, "tsmiConversionUnitEUR");
            this.tsmiConversionUnitEUR.BackgroundImage = null;
            this.tsmiConversionUnitEUR.Name = "tsmiConversionUnitEUR";
            this.tsmiConversionUnitEUR.ShortcutKeyDisplayString = null;
            // 
            // tsmiConversionUnitCNY
            // 
            resources.ApplyResources(this.tsmiConversionUnitCNY, "tsmiConversionUnitCNY");
            this.tsmiConversionUnitCNY.BackgroundImage = null;
            this.tsmiConversionUnitCNY.Name = "tsmiConversionUnitCNY";
            this.tsmiConversionUnitCNY.ShortcutKeyDisplayString = null;
            // 
            // tsmiConversionUnitKRW
            // 
            resources.ApplyResources(this.tsmiConversionUnitKRW, "tsmiConversionUnitKRW");
            this.tsmiConversionUnitKRW.BackgroundImage = null;
            this.tsmiConversionUnitKRW.Name = "tsmiConversionUnitKRW";
            this.tsmiConversionUnitKRW.ShortcutKeyDisplayString = null;
            // 
            // tsmiConversionUnitCO2
            // 
            resources.ApplyResources(this.tsmiConversionUnitCO2, "tsmiConversionUnitCO2");
            this.tsmiConversionUnitCO2.BackgroundImage = null;
            this.tsmiConversionUnitCO2.Name = "tsmiConversionUnitCO2";
            this.tsmiConversionUnitCO2.ShortcutKeyDisplayString = null;
            // 
            // set_noOfConnectedPowerSensorsMonitors
            // 
            this.set_noOfConnectedPowerSensorsMonitors.DataPropertyName = "No_of_connected_Power_Sensors_Monitors";
            resources.ApplyResources(this.set_noOfConnectedPowerSensorsMonitors, "set_noOfConnectedPowerSensorsMonitors");
            this.set_noOfConnectedPowerSensorsMonitors.Name = "set_noOfConnectedPowerSensorsMonitors";
            this.set_noOfConnectedPowerSensorsMonitors.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_noOfConnectedPowerSensorsMonitors.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_unitNoOffset
            // 
            this.set_unitNoOffset.DataPropertyName = "Unit_No_Offset";
            resources.ApplyResources(this.set_unitNoOffset, "set_unitNoOffset");
            this.set_unitNoOffset.Name = "set_unitNoOffset";
            this.set_unitNoOffset.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_noOfChannelsUsed
            // 
            this.set_noOfChannelsUsed.ContextMenuStrip = this.cmsNoOfChannelsUsed;
            this.set_noOfChannelsUsed.DataPropertyName = "No_of_channels_used";
            this.set_noOfChannelsUsed.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_noOfChannelsUsed, "set_noOfChannelsUsed");
            this.set_noOfChannelsUsed.Items.AddRange(new object[] {
            "1CH",
            "2CH",
            "3CH"});
            this.set_noOfChannelsUsed.Name = "set_noOfChannelsUsed";
            this.set_noOfChannelsUsed.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsNoOfChannelsUsed
            // 
            this.cmsNoOfChannelsUsed.AccessibleDescription = null;
            this.cmsNoOfChannelsUsed.AccessibleName = null;
            resources.ApplyResources(this.cmsNoOfChannelsUsed, "cmsNoOfChannelsUsed");
            this.cmsNoOfChannelsUsed.BackgroundImage = null;
            this.cmsNoOfChannelsUsed.Font = null;
            this.cmsNoOfChannelsUsed.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiNoOfChannelsUsed1CH,
            this.tsmiNoOfChannelsUsed2CH,
            this.tmsiNoOfChannelsUsed3CH});
            this.cmsNoOfChannelsUsed.Name = "cmsCHNumber";
            this.cmsNoOfChannelsUsed.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsNoOfChannelsUsed_ItemClicked);
            // 
            // tsmiNoOfChannelsUsed1CH
            // 
            resources.ApplyResources(this.tsmiNoOfChannelsUsed1CH, "tsmiNoOfChannelsUsed1CH");
            this.tsmiNoOfChannelsUsed1CH.BackgroundImage = null;
            this.tsmiNoOfChannelsUsed1CH.Name = "tsmiNoOfChannelsUsed1CH";
            this.tsmiNoOfChannelsUsed1CH.ShortcutKeyDisplayString = null;
            // 
            // tsmiNoOfChannelsUsed2CH
            // 
            resources.ApplyResources(this.tsmiNoOfChannelsUsed2CH, "tsmiNoOfChannelsUsed2CH");
            this.tsmiNoOfChannelsUsed2CH.BackgroundImage = null;
            this.tsmiNoOfChannelsUsed2CH.Name = "tsmiNoOfChannelsUsed2CH";
            this.tsmiNoOfChannelsUsed2CH.ShortcutKeyDisplayString = null;
            // 
            // tmsiNoOfChannelsUsed3CH
            // 
            resources.ApplyResources(this.tmsiNoOfChannelsUsed3CH, "tmsiNoOfChannelsUsed3CH");
            this.tmsiNoOfChannelsUsed3CH.BackgroundImage = null;
            this.tmsiNoOfChannelsUsed3CH.Name = "tmsiNoOfChannelsUsed3CH";
            this.tmsiNoOfChannelsUsed3CH.ShortcutKeyDisplayString = null;
            // 
            // set_applicableCircuit
            // 
            this.set_applicableCircuit.ContextMenuStrip = this.cmsApplicableCircuit;
            this.set_applicableCircuit.DataPropertyName = "Applicable_Circuit";
            this.set_applicableCircuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_applicableCircuit, "set_applicableCircuit");
            this.set_applicableCircuit.Items.AddRange(new object[] {
            "1P2",
            "1P3",
            "3P3",
            "3P4"});
            this.set_applicableCircuit.Name = "set_applicableCircuit";
            this.set_applicableCircuit.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsApplicableCircuit
            // 
            this.cmsApplicableCircuit.AccessibleDescription = null;
            this.cmsApplicableCircuit.AccessibleName = null;
            resources.ApplyResources(this.cmsApplicableCircuit, "cmsApplicableCircuit");
            this.cmsApplicableCircuit.BackgroundImage = null;
            this.cmsApplicableCircuit.Font = null;
            this.cmsApplicableCircuit.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiApplicableCircuit1P2,
            this.tsmiApplicableCircuit1P3,
            this.tsmiApplicableCircuit3P3,
            this.tsmiApplicableCircuit3P4});
            this.cmsApplicableCircuit.Name = "cmsMeasuringObject";
            this.cmsApplicableCircuit.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsApplicableCircuit_ItemClicked);
            // 
            // tsmiApplicableCircuit1P2
            // 
            resources.ApplyResources(this.tsmiApplicableCircuit1P2, "tsmiApplicableCircuit1P2");
            this.tsmiApplicableCircuit1P2.BackgroundImage = null;
            this.tsmiApplicableCircuit1P2.Name = "tsmiApplicableCircuit1P2";
            this.tsmiApplicableCircuit1P2.ShortcutKeyDisplayString = null;
            // 
            // tsmiApplicableCircuit1P3
            // 
            resources.ApplyResources(this.tsmiApplicableCircuit1P3, "tsmiApplicableCircuit1P3");
            this.tsmiApplicableCircuit1P3.BackgroundImage = null;
            this.tsmiApplicableCircuit1P3.Name = "tsmiApplicableCircuit1P3";
            this.tsmiApplicableCircuit1P3.ShortcutKeyDisplayString = null;
            // 
            // tsmiApplicableCircuit3P3
            // 
            resources.ApplyResources(this.tsmiApplicableCircuit3P3, "tsmiApplicableCircuit3P3");
            this.tsmiApplicableCircuit3P3.BackgroundImage = null;
            this.tsmiApplicableCircuit3P3.Name = "tsmiApplicableCircuit3P3";
            this.tsmiApplicableCircuit3P3.ShortcutKeyDisplayString = null;
            // 
            // tsmiApplicableCircuit3P4
            // 
            resources.ApplyResources(this.tsmiApplicableCircuit3P4, "tsmiApplicableCircuit3P4");
            this.tsmiApplicableCircuit3P4.BackgroundImage = null;
            this.tsmiApplicableCircuit3P4.Name = "tsmiApplicableCircuit3P4";
            this.tsmiApplicableCircuit3P4.ShortcutKeyDisplayString = null;
            // 
            // set_dedicatedCtType
            // 
            this.set_dedicatedCtType.ContextMenuStrip = this.cmsDedicatedCtType;
            this.set_dedicatedCtType.DataPropertyName = "Dedicated_CT_Type";
            this.set_dedicatedCtType.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_dedicatedCtType, "set_dedicatedCtType");
            this.set_dedicatedCtType.Items.AddRange(new object[] {
            "5A",
            "50A",
            "100A",
            "200A"});
            this.set_dedicatedCtType.Name = "set_dedicatedCtType";
            this.set_dedicatedCtType.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsDedicatedCtType
            // 
            this.cmsDedicatedCtType.AccessibleDescription = null;
            this.cmsDedicatedCtType.AccessibleName = null;
            resources.ApplyResources(this.cmsDedicatedCtType, "cmsDedicatedCtType");
            this.cmsDedicatedCtType.BackgroundImage = null;
            this.cmsDedicatedCtType.Font = null;
            this.cmsDedicatedCtType.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiDedicatedCtType5A,
            this.tsmiDedicatedCtType50A,
            this.tsmiDedicatedCtType100A,
            this.tsmiDedicatedCtType200A});
            this.cmsDedicatedCtType.Name = "cmsCTType";
            this.cmsDedicatedCtType.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsDedicatedCtType_ItemClicked);
            // 
            // tsmiDedicatedCtType5A
            // 
            resources.ApplyResources(this.tsmiDedicatedCtType5A, "tsmiDedicatedCtType5A");
            this.tsmiDedicatedCtType5A.BackgroundImage = null;
            this.tsmiDedicatedCtType5A.Name = "tsmiDedicatedCtType5A";
            this.tsmiDedicatedCtType5A.ShortcutKeyDisplayString = null;
            // 
            // tsmiDedicatedCtType50A
            // 
            resources.ApplyResources(this.tsmiDedicatedCtType50A, "tsmiDedicatedCtType50A");
            this.tsmiDedicatedCtType50A.BackgroundImage = null;
            this.tsmiDedicatedCtType50A.Name = "tsmiDedicatedCtType50A";
            this.tsmiDedicatedCtType50A.ShortcutKeyDisplayString = null;
            // 
            // tsmiDedicatedCtType100A
            // 
            resources.ApplyResources(this.tsmiDedicatedCtType100A, "tsmiDedicatedCtType100A");
            this.tsmiDedicatedCtType100A.BackgroundImage = null;
            this.tsmiDedicatedCtType100A.Name = "tsmiDedicatedCtType100A";
            this.tsmiDedicatedCtType100A.ShortcutKeyDisplayString = null;
            // 
            // tsmiDedicatedCtType200A
            // 
            resources.ApplyResources(this.tsmiDedicatedCtType200A, "tsmiDedicatedCtType200A");
            this.tsmiDedicatedCtType200A.BackgroundImage = null;
            this.tsmiDedicatedCtType200A.Name = "tsmiDedicatedCtType200A";
            this.tsmiDedicatedCtType200A.ShortcutKeyDisplayString = null;
            // 
            // set_measurementTargetVoltage
            // 
            this.set_measurementTargetVoltage.DataPropertyName = "Measurement_Target_Voltage";
            resources.ApplyResources(this.set_measurementTargetVoltage, "set_measurementTargetVoltage");
            this.set_measurementTargetVoltage.Name = "set_measurementTargetVoltage";
            this.set_measurementTargetVoltage.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_measurementTargetVoltage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_powerFactor
            // 
            this.set_powerFactor.DataPropertyName = "Power_Factor";
            resources.ApplyResources(this.set_powerFactor, "set_powerFactor");
            this.set_powerFactor.Name = "set_powerFactor";
            this.set_powerFactor.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_powerFactor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_frequency
            // 
            this.set_frequency.ContextMenuStrip = this.cmsFrequency;
            this.set_frequency.DataPropertyName = "Frequency";
            this.set_frequency.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_frequency, "set_frequency");
            this.set_frequency.Items.AddRange(new object[] {
            "50 Hz",
            "60 Hz"});
            this.set_frequency.Name = "set_frequency";
            this.set_frequency.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsFrequency
            // 
            this.cmsFrequency.AccessibleDescription = null;
            this.cmsFrequency.AccessibleName = null;
            resources.ApplyResources(this.cmsFrequency, "cmsFrequency");
            this.cmsFrequency.BackgroundImage = null;
            this.cmsFrequency.Font = null;
            this.cmsFrequency.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiFrequency50Hz,
            this.tsmiFrequency60Hz});
            this.cmsFrequency.Name = "cmsFrequency";
            this.cmsFrequency.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsFrequency_ItemClicked);
            // 
            // tsmiFrequency50Hz
            // 
            resources.ApplyResources(this.tsmiFrequency50Hz, "tsmiFrequency50Hz");
            this.tsmiFrequency50Hz.BackgroundImage = null;
            this.tsmiFrequency50Hz.Name = "tsmiFrequency50Hz";
            this.tsmiFrequency50Hz.ShortcutKeyDisplayString = null;
            // 
            // tsmiFrequency60Hz
            // 
            resources.ApplyResources(this.tsmiFrequency60Hz, "tsmiFrequency60Hz");
            this.tsmiFrequency60Hz.BackgroundImage = null;
            this.tsmiFrequency60Hz.Name = "tsmiFrequency60Hz";
            this.tsmiFrequency60Hz.ShortcutKeyDisplayString = null;
            // 
            // set_ratedPrimarySideCurrentValue
            // 
            this.set_ratedPrimarySideCurrentValue.DataPropertyName = "Rated_Primary_Side_Current_Value";
            resources.ApplyResources(this.set_ratedPrimarySideCurrentValue, "set_ratedPrimarySideCurrentValue");
            this.set_ratedPrimarySideCurrentValue.Name = "set_ratedPrimarySideCurrentValue";
            this.set_ratedPrimarySideCurrentValue.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_ratedPrimarySideCurrentValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_lowCutCurrentRatio
            // 
            this.set_lowCutCurrentRatio.DataPropertyName = "Low_Cut_Current_Ratio";
            resources.ApplyResources(this.set_lowCutCurrentRatio, "set_lowCutCurrentRatio");
            this.set_lowCutCurrentRatio.Name = "set_lowCutCurrentRatio";
            this.set_lowCutCurrentRatio.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_lowCutCurrentRatio.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_measurementRange
            // 
            this.set_measurementRange.ContextMenuStrip = this.cmsMeasurementRange;
            this.set_measurementRange.DataPropertyName = "Measurement_Range";
            this.set_measurementRange.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_measurementRange, "set_measurementRange");
            this.set_measurementRange.Items.AddRange(new object[] {
            "微小",
            "通常",
            "自動"});
            this.set_measurementRange.Name = "set_measurementRange";
            this.set_measurementRange.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsMeasurementRange
            // 
            this.cmsMeasurementRange.AccessibleDescription = null;
            this.cmsMeasurementRange.AccessibleName = null;
            resources.ApplyResources(this.cmsMeasurementRange, "cmsMeasurementRange");
            this.cmsMeasurementRange.BackgroundImage = null;
            this.cmsMeasurementRange.Font = null;
            this.cmsMeasurementRange.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiMeasurementRangeNormal,
            this.tsmiMeasurementRangeAuto});
            this.cmsMeasurementRange.Name = "cmsRange";
            this.cmsMeasurementRange.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsMeasurementRange_ItemClicked);
            // 
            // tsmiMeasurementRangeNormal
            // 
            resources.ApplyResources(this.tsmiMeasurementRangeNormal, "tsmiMeasurementRangeNormal");
            this.tsmiMeasurementRangeNormal.BackgroundImage = null;
            this.tsmiMeasurementRangeNormal.Name = "tsmiMeasurementRangeNormal";
            this.tsmiMeasurementRangeNormal.ShortcutKeyDisplayString = null;
            // 
            // tsmiMeasurementRangeAuto
            // 
            resources.ApplyResources(this.tsmiMeasurementRangeAuto, "tsmiMeasurementRangeAuto");
            this.tsmiMeasurementRangeAuto.BackgroundImage = null;
            this.tsmiMeasurementRangeAuto.Name = "tsmiMeasurementRangeAuto";
            this.tsmiMeasurementRangeAuto.ShortcutKeyDisplayString = null;
            // 
            // set_startTrigger
            // 
            this.set_startTrigger.ContextMenuStrip = this.cmsStartTrigger;
            this.set_startTrigger.DataPropertyName = "Start_Trigger";
            this.set_startTrigger.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_startTrigger, "set_startTrigger");
            this.set_startTrigger.Items.AddRange(new object[] {
            "OFF",
            "時刻指定"});
            this.set_startTrigger.Name = "set_startTrigger";
            this.set_startTrigger.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // cmsStartTrigger
            // 
            this.cmsStartTrigger.AccessibleDescription = null;
            this.cmsStartTrigger.AccessibleName = null;
            resources.ApplyResources(this.cmsStartTrigger, "cmsStartTrigger");
            this.cmsStartTrigger.BackgroundImage = null;
            this.cmsStartTrigger.Font = null;
            this.cmsStartTrigger.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiStartTriggerOFF,
            this.tsmiStartTriggerSpecifyTime});
            this.cmsStartTrigger.Name = "ｃmsStartTimerSettings";
            this.cmsStartTrigger.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsStartTrigger_ItemClicked);
            // 
            // tsmiStartTriggerOFF
            // 
            resources.ApplyResources(this.tsmiStartTriggerOFF, "tsmiStartTriggerOFF");
            this.tsmiStartTriggerOFF.BackgroundImage = null;
            this.tsmiStartTriggerOFF.Name = "tsmiStartTriggerOFF";
            this.tsmiStartTriggerOFF.ShortcutKeyDisplayString = null;
            // 
            // tsmiStartTriggerSpecifyTime
            // 
            resources.ApplyResources(this.tsmiStartTriggerSpecifyTime, "tsmiStartTriggerSpecifyTime");
            this.tsmiStartTriggerSpecifyTime.BackgroundImage = null;
            this.tsmiStartTriggerSpecifyTime.Name = "tsmiStartTriggerSpecifyTime";
            this.tsmiStartTriggerSpecifyTime.ShortcutKeyDisplayString = null;
            // 
            // set_endTrigger
            // 
            this.set_endTrigger.ContextMenuStrip = this.cmsEndTrigger;
            this.set_endTrigger.DataPropertyName = "End_Trigger";
            this.set_endTrigger.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.set_endTrigger, "set_endTrigger");
            this.set_endTrigger.Items.AddRange(new object[] {
            "OFF",
            "時刻指定",
            "経過時間"});
            this.set_endTrigger.Name = "set_endTrigger";
            // 
            // cmsEndTrigger
            // 
            this.cmsEndTrigger.AccessibleDescription = null;
            this.cmsEndTrigger.AccessibleName = null;
            resources.ApplyResources(this.cmsEndTrigger, "cmsEndTrigger");
            this.cmsEndTrigger.BackgroundImage = null;
            this.cmsEndTrigger.Font = null;
            this.cmsEndTrigger.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiEndTriggerOFF,
            this.tsmiEndTriggerSpecifyTime,
            this.tsmiEndTriggerElapsedTime});
            this.cmsEndTrigger.Name = "cmsTimer";
            this.cmsEndTrigger.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.cmsEndTrigger_ItemClicked);
            // 
            // tsmiEndTriggerOFF
            // 
            resources.ApplyResources(this.tsmiEndTriggerOFF, "tsmiEndTriggerOFF");
            this.tsmiEndTriggerOFF.BackgroundImage = null;
            this.tsmiEndTriggerOFF.Name = "tsmiEndTriggerOFF";
            this.tsmiEndTriggerOFF.ShortcutKeyDisplayString = null;
            // 
            // tsmiEndTriggerSpecifyTime
            // 
            resources.ApplyResources(this.tsmiEndTriggerSpecifyTime, "tsmiEndTriggerSpecifyTime");
            this.tsmiEndTriggerSpecifyTime.BackgroundImage = null;
            this.tsmiEndTriggerSpecifyTime.Name = "tsmiEndTriggerSpecifyTime";
            this.tsmiEndTriggerSpecifyTime.ShortcutKeyDisplayString = null;
            // 
            // tsmiEndTriggerElapsedTime
            // 
            resources.ApplyResources(this.tsmiEndTriggerElapsedTime, "tsmiEndTriggerElapsedTime");
            this.tsmiEndTriggerElapsedTime.BackgroundImage = null;
            this.tsmiEndTriggerElapsedTime.Name = "tsmiEndTriggerElapsedTime";
            this.tsmiEndTriggerElapsedTime.ShortcutKeyDisplayString = null;
            // 
            // set_startTime
            // 
            this.set_startTime.DataPropertyName = "Start_Time";
            resources.ApplyResources(this.set_startTime, "set_startTime");
            this.set_startTime.Name = "set_startTime";
            this.set_startTime.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_startTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_endTime
            // 
            this.set_endTime.DataPropertyName = "End_Time";
            resources.ApplyResources(this.set_endTime, "set_endTime");
            this.set_endTime.Name = "set_endTime";
            this.set_endTime.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_endTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // set_elapsedTime
            // 
            this.set_elapsedTime.DataPropertyName = "Elapsed_Time";
            resources.ApplyResources(this.set_elapsedTime, "set_elapsedTime");
            this.set_elapsedTime.Name = "set_elapsedTime";
            this.set_elapsedTime.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.set_elapsedTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // btnWriteSettings
            // 
            resources.ApplyResources(this.btnWriteSettings, "btnWriteSettings");
            this.btnWriteSettings.BackgroundImage = null;
            this.btnWriteSettings.Font = null;
            this.btnWriteSettings.Name = "btnWriteSettings";
            this.btnWriteSettings.UseVisualStyleBackColor = true;
            this.btnWriteSettings.Click += new System.EventHandler(this.btnWriteSettings_Click);
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.BackgroundImage = null;
            this.tabControl1.Controls.Add(this.tabRemoteExec);
            this.tabControl1.Controls.Add(this.tabParameterSetting);
            this.tabControl1.Font = null;
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Selecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabControl1_Selecting);
            // 
            // tabRemoteExec
            // 
            resources.ApplyResources(this.tabRemoteExec, TAB_REMOTE_EXECUTE);
            this.tabRemoteExec.BackColor = System.Drawing.Color.Transparent;
            this.tabRemoteExec.BackgroundImage = null;
            this.tabRemoteExec.Controls.Add(this.cmbMode);
            this.tabRemoteExec.Controls.Add(this.lblMode);
            this.tabRemoteExec.Controls.Add(this.label3);
            this.tabRemoteExec.Controls.Add(this.cmbCommand);
            this.tabRemoteExec.Controls.Add(this.btnCancelAll);
            this.tabRemoteExec.Controls.Add(this.btnSend);
            this.tabRemoteExec.Controls.Add(this.btnSelectAll);
            this.tabRemoteExec.Controls.Add(this.btnUpdateStatus);
            this.tabRemoteExec.Controls.Add(this.label2);
            this.tabRemoteExec.Controls.Add(this.groupBox1);
            this.tabRemoteExec.Controls.Add(this.dataGridView2);
            this.tabRemoteExec.Font = null;
            this.tabRemoteExec.Name = TAB_REMOTE_EXECUTE;
            this.tabRemoteExec.UseVisualStyleBackColor = true;
            // 
            // cmbMode
            // 
            resources.ApplyResources(this.cmbMode, "cmbMode");
            this.cmbMode.BackgroundImage = null;
            this.cmbMode.Font = null;
            this.cmbMode.FormattingEnabled = true;
            this.cmbMode.Items.AddRange(new object[] {
            resources.GetString("cmbMode.Items"),
            resources.GetString("cmbMode.Items1"),
            resources.GetString("cmbMode.Items2")});
            this.cmbMode.Name = "cmbMode";
            // 
            // lblMode
            // 
            resources.ApplyResources(this.lblMode, "lblMode");
            this.lblMode.Font = null;
            this.lblMode.Name = "lblMode";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Font = null;
            this.label3.Name = "label3";
            // 
            // cmbCommand
            // 
            resources.ApplyResources(this.cmbCommand, "cmbCommand");
            this.cmbCommand.BackgroundImage = null;
            this.cmbCommand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCommand.Font = null;
            this.cmbCommand.FormattingEnabled = true;
            this.cmbCommand.Items.AddRange(new object[] {
            resources.GetString("cmbCommand.Items"),
            resources.GetString("cmbCommand.Items1"),
            resources.GetString("cmbCommand.Items2"),
            resources.GetString("cmbCommand.Items3"),
            resources.GetString("cmbCommand.Items4"),
            resources.GetString("cmbCommand.Items5"),
            resources.GetString("cmbCommand.Items6"),
            resources.GetString("cmbCommand.Items7"),
            resources.GetString("cmbCommand.Items8")});
            this.cmbCommand.Name = "cmbCommand";
            this.cmbCommand.SelectedIndexChanged += new System.EventHandler(this.cmbCommand_SelectedIndexChanged);
            // 
            // btnCancelAll
            // 
            resources.ApplyResources(this.btnCancelAll, "btnCancelAll");
            this.btnCancelAll.BackgroundImage = null;
            this.btnCancelAll.Font = null;
            this.btnCancelAll.Name = "btnCancelAll";
            this.btnCancelAll.UseVisualStyleBackColor = true;
            this.btnCancelAll.Click += new System.EventHandler(this.btnCancelAll_Click);
            // 
            // btnSend
            // 
            resources.ApplyResources(this.btnSend, "btnSend");
            this.btnSend.BackgroundImage = null;
            this.btnSend.Font = null;
            this.btnSend.Name = "btnSend";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.BackgroundImage = null;
            this.btnSelectAll.Font = null;
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnUpdateStatus
            // 
            resources.ApplyResources(this.btnUpdateStatus, "btnUpdateStatus");
            this.btnUpdateStatus.BackgroundImage = null;
            this.btnUpdateStatus.Font = null;
            this.btnUpdateStatus.Name = "btnUpdateStatus";
            this.btnUpdateStatus.UseVisualStyleBackColor = true;
            this.btnUpdateStatus.Click += new System.EventHandler(this.btnUpdateStatus_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Font = null;
            this.label2.Name = "label2";
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.BackgroundImage = null;
            this.groupBox1.Font = null;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // dataGridView2
            // 
            resources.ApplyResources(this.dataGridView2, "dataGridView2");
            this.dataGridView2.AllowUserToAddRows = false;
            this.dataGridView2.AllowUserToDeleteRows = false;
            this.dataGridView2.AllowUserToResizeColumns = false;
            this.dataGridView2.AllowUserToResizeRows = false;
            this.dataGridView2.BackgroundImage = null;
            this.dataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView2.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.target,
            this.ope_no,
            this.ope_deviceName,
            this.ope_serialNo,
            this.ope_ipAddress,
            this.ope_status,
            this.ope_errorStatus,
            this.ope_recordedDataCount,
            this.ope_alarmStatus,
            this.ope_checkTimeLag});
            this.dataGridView2.Font = null;
            this.dataGridView2.Name = "dataGridView2";
            this.dataGridView2.RowHeadersVisible = false;
            this.dataGridView2.RowTemplate.Height = 21;
            this.dataGridView2.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView2_CellValueChanged);
            this.dataGridView2.Paint += new System.Windows.Forms.PaintEventHandler(this.dataGridView2_Paint);
            this.dataGridView2.SelectionChanged += new System.EventHandler(this.dataGridView2_SelectionChanged);
            this.dataGridView2.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView2_CellContentClick);
            // 
            // target
            // 
            this.target.Frozen = true;
            resources.ApplyResources(this.target, "target");
            this.target.Name = "target";
            // 
            // ope_no
            // 
            this.ope_no.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader;
            this.ope_no.DataPropertyName = "No";
            this.ope_no.Frozen = true;
            resources.ApplyResources(this.ope_no, "ope_no");
            this.ope_no.Name = "ope_no";
            this.ope_no.ReadOnly = true;
            this.ope_no.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ope_no.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_deviceName
            // 
            this.ope_deviceName.DataPropertyName = "Device_Name";
            this.ope_deviceName.Frozen = true;
            resources.ApplyResources(this.ope_deviceName, "ope_deviceName");
            this.ope_deviceName.Name = "ope_deviceName";
            this.ope_deviceName.ReadOnly = true;
            this.ope_deviceName.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.ope_deviceName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_serialNo
            // 
            this.ope_serialNo.DataPropertyName = "Serial_No";
            resources.ApplyResources(this.ope_serialNo, "ope_serialNo");
            this.ope_serialNo.Name = "ope_serialNo";
            this.ope_serialNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_ipAddress
            // 
            this.ope_ipAddress.DataPropertyName = "IP_Address";
            resources.ApplyResources(this.ope_ipAddress, "ope_ipAddress");
            this.ope_ipAddress.Name = "ope_ipAddress";
            this.ope_ipAddress.ReadOnly = true;
            this.ope_ipAddress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_status
            // 
            this.ope_status.DataPropertyName = "Status";
            resources.ApplyResources(this.ope_status, "ope_status");
            this.ope_status.Name = "ope_status";
            this.ope_status.ReadOnly = true;
            this.ope_status.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_errorStatus
            // 
            this.ope_errorStatus.DataPropertyName = "Error_Status";
            resources.ApplyResources(this.ope_errorStatus, "ope_errorStatus");
            this.ope_errorStatus.Name = "ope_errorStatus";
            this.ope_errorStatus.ReadOnly = true;
            this.ope_errorStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_recordedDataCount
            // 
            this.ope_recordedDataCount.DataPropertyName = "Recorded_Data_Count";
            resources.ApplyResources(this.ope_recordedDataCount, "ope_recordedDataCount");
            this.ope_recordedDataCount.Name = "ope_recordedDataCount";
            this.ope_recordedDataCount.ReadOnly = true;
            this.ope_recordedDataCount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_alarmStatus
            // 
            this.ope_alarmStatus.DataPropertyName = "Alarm_Status";
            resources.ApplyResources(this.ope_alarmStatus, "ope_alarmStatus");
            this.ope_alarmStatus.Name = "ope_alarmStatus";
            this.ope_alarmStatus.ReadOnly = true;
            this.ope_alarmStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ope_checkTimeLag
            // 
            this.ope_checkTimeLag.DataPropertyName = "Check_Time_Lag";
            resources.ApplyResources(this.ope_checkTimeLag, "ope_checkTimeLag");
            this.ope_checkTimeLag.Name = "ope_checkTimeLag";
            this.ope_checkTimeLag.ReadOnly = true;
            this.ope_checkTimeLag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // MainForm
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.menuStrip1);
            this.Controls.Add(this.btnExit);
            this.Font = null;
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "MainForm";
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.Shown += new System.EventHandler(this.MainForm_Shown);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainForm_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.tabParameterSetting.ResumeLayout(false);
            this.tabParameterSetting.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.cmsMeasurementCycle.ResumeLayout(false);
            this.cmsRecordingMode.ResumeLayout(false);
            this.cmsMeasurementMode.ResumeLayout(false);
            this.cmsOnOff.ResumeLayout(false);
            this.cmsIntegrationReset.ResumeLayout(false);
            this.cmsConversionUnit.ResumeLayout(false);
            this.cmsNoOfChannelsUsed.ResumeLayout(false);
            this.cmsApplicableCircuit.ResumeLayout(false);
            this.cmsDedicatedCtType.ResumeLayout(false);
            this.cmsFrequency.ResumeLayout(false);
            this.cmsMeasurementRange.ResumeLayout(false);
            this.cmsStartTrigger.ResumeLayout(false);
            this.cmsEndTrigger.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabRemoteExec.ResumeLayout(false);
            this.tabRemoteExec.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
