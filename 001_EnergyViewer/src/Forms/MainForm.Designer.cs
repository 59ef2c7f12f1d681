namespace EnergyViewer.Forms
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

        #region Windows フォーム デザイナで生成されたコード

        private void InitializeComponent()
        {
            this.MainMenu = new System.Windows.Forms.MenuStrip();
            this.FileMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.OpenMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.NewMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.AppendMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.MargeMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CompareMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SaveMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SaveAsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CsvMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ExitMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SettingMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.HelpMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ManualMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.TopPanel = new System.Windows.Forms.Panel();
            this.DateState = new EnergyViewer.Forms.Controls.DateStateControl();
            this.RangeGroup = new System.Windows.Forms.GroupBox();
            this.MinuteRadio = new System.Windows.Forms.RadioButton();
            this.HourRadio = new System.Windows.Forms.RadioButton();
            this.DayRadio = new System.Windows.Forms.RadioButton();
            this.MonthRadio = new System.Windows.Forms.RadioButton();
            this.YearRadio = new System.Windows.Forms.RadioButton();
            this.DateRangePanel = new System.Windows.Forms.Panel();
            this.Date30Radio = new System.Windows.Forms.RadioButton();
            this.Date60Radio = new System.Windows.Forms.RadioButton();
            this.PatternGroup = new System.Windows.Forms.GroupBox();
            this.SumRadio = new System.Windows.Forms.RadioButton();
            this.StackRadio = new System.Windows.Forms.RadioButton();
            this.CompRadio = new System.Windows.Forms.RadioButton();
            this.LeftAxisLabel = new System.Windows.Forms.Label();
            this.LeftAxisCombo = new System.Windows.Forms.ComboBox();
            this.RightAxisLabel = new System.Windows.Forms.Label();
            this.RightAxisCombo = new System.Windows.Forms.ComboBox();
            this.RightPanel = new System.Windows.Forms.Panel();
            this.ChannelGrid = new System.Windows.Forms.DataGridView();
            this.CheckColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ColorColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LabelColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.KikiColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PlaceColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Stats = new EnergyViewer.Forms.Controls.StatsGridControl();
            this.Chart = new C1.Win.C1Chart.C1Chart();
            this.StatusStrip = new System.Windows.Forms.StatusStrip();
            this.StatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.ProgressBar = new System.Windows.Forms.ToolStripProgressBar();
            this.ProcessCancelButton = new System.Windows.Forms.ToolStripButton();
            this.MainMenu.SuspendLayout();
            this.TopPanel.SuspendLayout();
            this.RangeGroup.SuspendLayout();
            this.PatternGroup.SuspendLayout();
            this.RightPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ChannelGrid)).BeginInit();
            this.StatusStrip.SuspendLayout();
            this.SuspendLayout();
            //
            // MainMenu
            //
            this.MainMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.FileMenuItem, this.ToolMenuItem, this.HelpMenuItem});
            this.MainMenu.Name = "MainMenu";
            this.FileMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.OpenMenuItem, this.NewMenuItem, this.AppendMenuItem, this.MargeMenuItem, this.CompareMenuItem,
            new System.Windows.Forms.ToolStripSeparator(), this.SaveMenuItem, this.SaveAsMenuItem,
            new System.Windows.Forms.ToolStripSeparator(), this.CsvMenuItem,
            new System.Windows.Forms.ToolStripSeparator(), this.ExitMenuItem});
            this.FileMenuItem.Text = "ファイル(&F)";
            this.OpenMenuItem.Text = "開く(&O)...";
            this.OpenMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O;
            this.OpenMenuItem.Click += new System.EventHandler(this.OpenMenuItem_Click);
            this.NewMenuItem.Text = "フォルダから新規作成(&N)...";
            this.NewMenuItem.Click += new System.EventHandler(this.NewMenuItem_Click);
            this.AppendMenuItem.Text = "フォルダのデータを追加(&A)...";
            this.AppendMenuItem.Click += new System.EventHandler(this.AppendMenuItem_Click);
            this.MargeMenuItem.Text = "ファイルの結合(&M)...";
            this.MargeMenuItem.Click += new System.EventHandler(this.MargeMenuItem_Click);
            this.CompareMenuItem.Text = "比較ファイルを開く(&C)...";
            this.CompareMenuItem.Click += new System.EventHandler(this.CompareMenuItem_Click);
            this.SaveMenuItem.Text = "上書き保存(&S)";
            this.SaveMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S;
            this.SaveMenuItem.Click += new System.EventHandler(this.SaveMenuItem_Click);
            this.SaveAsMenuItem.Text = "名前を付けて保存(&V)...";
            this.SaveAsMenuItem.Click += new System.EventHandler(this.SaveAsMenuItem_Click);
            this.CsvMenuItem.Text = "CSV出力(&E)...";
            this.CsvMenuItem.Click += new System.EventHandler(this.CsvMenuItem_Click);
            this.ExitMenuItem.Text = "終了(&X)";
            this.ExitMenuItem.Click += new System.EventHandler(this.ExitMenuItem_Click);
            this.ToolMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.SettingMenuItem });
            this.ToolMenuItem.Text = "ツール(&T)";
            this.SettingMenuItem.Text = "設定(&S)...";
            this.SettingMenuItem.Click += new System.EventHandler(this.SettingMenuItem_Click);
            this.HelpMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ManualMenuItem });
            this.HelpMenuItem.Text = "ヘルプ(&H)";
            this.ManualMenuItem.Text = "マニュアル(&M)";
            this.ManualMenuItem.Click += new System.EventHandler(this.ManualMenuItem_Click);
            //
            // TopPanel
            //
            this.TopPanel.Controls.Add(this.DateState);
            this.TopPanel.Controls.Add(this.RangeGroup);
            this.TopPanel.Controls.Add(this.PatternGroup);
            this.TopPanel.Controls.Add(this.LeftAxisLabel);
            this.TopPanel.Controls.Add(this.LeftAxisCombo);
            this.TopPanel.Controls.Add(this.RightAxisLabel);
            this.TopPanel.Controls.Add(this.RightAxisCombo);
            this.TopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.TopPanel.Size = new System.Drawing.Size(1000, 96);
            this.DateState.Location = new System.Drawing.Point(8, 6);
            this.DateState.Size = new System.Drawing.Size(500, 28);
            this.DateState.CurrentDateChanged += new System.EventHandler(this.DateState_CurrentDateChanged);
            //
            // RangeGroup
            //
            this.RangeGroup.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.MinuteRadio, this.HourRadio, this.DayRadio, this.MonthRadio, this.YearRadio, this.DateRangePanel});
            this.RangeGroup.Location = new System.Drawing.Point(8, 38);
            this.RangeGroup.Size = new System.Drawing.Size(456, 52);
            this.RangeGroup.Text = "表示範囲";
            this.MinuteRadio.Location = new System.Drawing.Point(8, 20);
            this.MinuteRadio.Size = new System.Drawing.Size(64, 24);
            this.MinuteRadio.Text = "分";
            this.HourRadio.Location = new System.Drawing.Point(72, 20);
            this.HourRadio.Size = new System.Drawing.Size(64, 24);
            this.HourRadio.Text = "時";
            this.DayRadio.Location = new System.Drawing.Point(136, 20);
            this.DayRadio.Size = new System.Drawing.Size(64, 24);
            this.DayRadio.Text = "日";
            this.MonthRadio.Location = new System.Drawing.Point(200, 20);
            this.MonthRadio.Size = new System.Drawing.Size(64, 24);
            this.MonthRadio.Text = "月";
            this.YearRadio.Location = new System.Drawing.Point(264, 20);
            this.YearRadio.Size = new System.Drawing.Size(64, 24);
            this.YearRadio.Text = "年";
            this.MinuteRadio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            this.HourRadio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            this.DayRadio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            this.MonthRadio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            this.YearRadio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            // the day split sits in its own panel, so its radios form a group of their own
            this.DateRangePanel.Controls.Add(this.Date30Radio);
            this.DateRangePanel.Controls.Add(this.Date60Radio);
            this.DateRangePanel.Location = new System.Drawing.Point(330, 16);
            this.DateRangePanel.Size = new System.Drawing.Size(126, 30);
            this.Date30Radio.Location = new System.Drawing.Point(2, 4);
            this.Date30Radio.Size = new System.Drawing.Size(60, 24);
            this.Date30Radio.Text = "30分";
            this.Date60Radio.Location = new System.Drawing.Point(64, 4);
            this.Date60Radio.Size = new System.Drawing.Size(60, 24);
            this.Date60Radio.Text = "60分";
            this.Date30Radio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            this.Date60Radio.CheckedChanged += new System.EventHandler(this.RangeRadio_CheckedChanged);
            //
            // PatternGroup
            //
            this.PatternGroup.Controls.AddRange(new System.Windows.Forms.Control[] { this.SumRadio, this.StackRadio, this.CompRadio });
            this.PatternGroup.Location = new System.Drawing.Point(472, 38);
            this.PatternGroup.Size = new System.Drawing.Size(300, 52);
            this.PatternGroup.Text = "表示方法";
            this.SumRadio.Location = new System.Drawing.Point(8, 20);
            this.SumRadio.Size = new System.Drawing.Size(80, 24);
            this.SumRadio.Text = "合計";
            this.StackRadio.Location = new System.Drawing.Point(90, 20);
            this.StackRadio.Size = new System.Drawing.Size(90, 24);
            this.StackRadio.Text = "積上げ";
            this.CompRadio.Location = new System.Drawing.Point(182, 20);
            this.CompRadio.Size = new System.Drawing.Size(114, 24);
            this.CompRadio.Text = "比較";
            this.SumRadio.CheckedChanged += new System.EventHandler(this.PatternRadio_CheckedChanged);
            this.StackRadio.CheckedChanged += new System.EventHandler(this.PatternRadio_CheckedChanged);
            this.CompRadio.CheckedChanged += new System.EventHandler(this.PatternRadio_CheckedChanged);
            //
            // axis combos
            //
            this.LeftAxisLabel.Location = new System.Drawing.Point(575, 10);
            this.LeftAxisLabel.Size = new System.Drawing.Size(80, 20);
            this.LeftAxisLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.LeftAxisLabel.Text = "左軸：";
            this.LeftAxisCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.LeftAxisCombo.Location = new System.Drawing.Point(657, 10);
            this.LeftAxisCombo.Size = new System.Drawing.Size(150, 20);
            this.LeftAxisCombo.SelectedIndexChanged += new System.EventHandler(this.AxisCombo_SelectedIndexChanged);
            this.RightAxisLabel.Location = new System.Drawing.Point(811, 10);
            this.RightAxisLabel.Size = new System.Drawing.Size(80, 20);
            this.RightAxisLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.RightAxisLabel.Text = "右軸：";
            this.RightAxisCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.RightAxisCombo.Location = new System.Drawing.Point(893, 10);
            this.RightAxisCombo.Size = new System.Drawing.Size(150, 20);
            this.RightAxisCombo.SelectedIndexChanged += new System.EventHandler(this.AxisCombo_SelectedIndexChanged);
            //
            // RightPanel: channels above, statistics below
            //
            this.RightPanel.Controls.Add(this.ChannelGrid);
            this.RightPanel.Controls.Add(this.Stats);
            this.RightPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.RightPanel.Size = new System.Drawing.Size(340, 500);
            this.ChannelGrid.AllowUserToAddRows = false;
            this.ChannelGrid.AllowUserToDeleteRows = false;
            this.ChannelGrid.AllowUserToResizeRows = false;
            this.ChannelGrid.RowHeadersVisible = false;
            this.ChannelGrid.RowTemplate.Height = 26;
            this.ChannelGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.ChannelGrid.BackgroundColor = System.Drawing.SystemColors.Window;
            this.ChannelGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.CheckColumn, this.ColorColumn, this.LabelColumn, this.KikiColumn, this.PlaceColumn});
            this.ChannelGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ChannelGrid.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.ChannelGrid_CellContentClick);
            this.CheckColumn.HeaderText = "表示";
            this.CheckColumn.Width = 40;
            this.ColorColumn.HeaderText = "色";
            this.ColorColumn.ReadOnly = true;
            this.ColorColumn.Width = 34;
            this.LabelColumn.HeaderText = "測定対象";
            this.LabelColumn.ReadOnly = true;
            this.LabelColumn.Width = 120;
            this.KikiColumn.HeaderText = "機器";
            this.KikiColumn.ReadOnly = true;
            this.KikiColumn.Width = 80;
            this.PlaceColumn.HeaderText = "場所";
            this.PlaceColumn.ReadOnly = true;
            this.PlaceColumn.Width = 60;
            this.Stats.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.Stats.Size = new System.Drawing.Size(340, 240);
            //
            // Chart
            //
            this.Chart.Dock = System.Windows.Forms.DockStyle.Fill;
            //
            // StatusStrip
            //
            this.StatusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.StatusLabel, this.ProgressBar, this.ProcessCancelButton });
            this.StatusLabel.Spring = true;
            this.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.ProgressBar.Size = new System.Drawing.Size(200, 16);
            this.ProgressBar.Visible = false;
            this.ProcessCancelButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ProcessCancelButton.Text = "キャンセル";
            this.ProcessCancelButton.Visible = false;
            this.ProcessCancelButton.Click += new System.EventHandler(this.ProcessCancelButton_Click);
            //
            // MainForm
            //
            this.ClientSize = new System.Drawing.Size(1100, 700);
            this.Controls.Add(this.Chart);
            this.Controls.Add(this.RightPanel);
            this.Controls.Add(this.TopPanel);
            this.Controls.Add(this.StatusStrip);
            this.Controls.Add(this.MainMenu);
            this.Font = new System.Drawing.Font("MS UI Gothic", 9F);
            this.MainMenuStrip = this.MainMenu;
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "EnergyViewer";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.MainMenu.ResumeLayout(false);
            this.MainMenu.PerformLayout();
            this.TopPanel.ResumeLayout(false);
            this.RangeGroup.ResumeLayout(false);
            this.PatternGroup.ResumeLayout(false);
            this.RightPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ChannelGrid)).EndInit();
            this.StatusStrip.ResumeLayout(false);
            this.StatusStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.MenuStrip MainMenu;
        private System.Windows.Forms.ToolStripMenuItem FileMenuItem;
        private System.Windows.Forms.ToolStripMenuItem OpenMenuItem;
        private System.Windows.Forms.ToolStripMenuItem NewMenuItem;
        private System.Windows.Forms.ToolStripMenuItem AppendMenuItem;
        private System.Windows.Forms.ToolStripMenuItem MargeMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CompareMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SaveMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SaveAsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CsvMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ExitMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ToolMenuItem;
        private System.Windows.Forms.ToolStripMenuItem SettingMenuItem;
        private System.Windows.Forms.ToolStripMenuItem HelpMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ManualMenuItem;
        private System.Windows.Forms.Panel TopPanel;
        private EnergyViewer.Forms.Controls.DateStateControl DateState;
        private System.Windows.Forms.GroupBox RangeGroup;
        private System.Windows.Forms.RadioButton MinuteRadio;
        private System.Windows.Forms.RadioButton HourRadio;
        private System.Windows.Forms.RadioButton DayRadio;
        private System.Windows.Forms.RadioButton MonthRadio;
        private System.Windows.Forms.RadioButton YearRadio;
        private System.Windows.Forms.Panel DateRangePanel;
        private System.Windows.Forms.RadioButton Date30Radio;
        private System.Windows.Forms.RadioButton Date60Radio;
        private System.Windows.Forms.GroupBox PatternGroup;
        private System.Windows.Forms.RadioButton SumRadio;
        private System.Windows.Forms.RadioButton StackRadio;
        private System.Windows.Forms.RadioButton CompRadio;
        private System.Windows.Forms.Label LeftAxisLabel;
        private System.Windows.Forms.ComboBox LeftAxisCombo;
        private System.Windows.Forms.Label RightAxisLabel;
        private System.Windows.Forms.ComboBox RightAxisCombo;
        private System.Windows.Forms.Panel RightPanel;
        private System.Windows.Forms.DataGridView ChannelGrid;
        private System.Windows.Forms.DataGridViewCheckBoxColumn CheckColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColorColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn LabelColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn KikiColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn PlaceColumn;
        private EnergyViewer.Forms.Controls.StatsGridControl Stats;
        private C1.Win.C1Chart.C1Chart Chart;
        private System.Windows.Forms.StatusStrip StatusStrip;
        private System.Windows.Forms.ToolStripStatusLabel StatusLabel;
        private System.Windows.Forms.ToolStripProgressBar ProgressBar;
        private System.Windows.Forms.ToolStripButton ProcessCancelButton;
    }
}
