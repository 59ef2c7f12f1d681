namespace EnergyViewer.Forms.Controls
{
    partial class DateStateControl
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

        #region コンポーネント デザイナで生成されたコード

        /// <summary> 
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.HourLabel = new System.Windows.Forms.Label();
            this.HourCombo = new System.Windows.Forms.ComboBox();
            this.DayLabel = new System.Windows.Forms.Label();
            this.DayCombo = new System.Windows.Forms.ComboBox();
            this.MonthLabel = new System.Windows.Forms.Label();
            this.YearLabel = new System.Windows.Forms.Label();
            this.MonthCombo = new System.Windows.Forms.ComboBox();
            this.YearCombo = new System.Windows.Forms.ComboBox();
            this.CurrentNextButton = new System.Windows.Forms.Button();
            this.CurrentPrevButton = new System.Windows.Forms.Button();
            this.MinuteLabel = new System.Windows.Forms.Label();
            this.MinuteCombo = new System.Windows.Forms.ComboBox();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // HourLabel
            // 
            this.HourLabel.AutoSize = true;
            this.HourLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.HourLabel.Location = new System.Drawing.Point(296, 9);
            this.HourLabel.Name = "HourLabel";
            this.HourLabel.Size = new System.Drawing.Size(18, 12);
            this.HourLabel.TabIndex = 28;
            this.HourLabel.Text = "時";
            // 
            // HourCombo
            // 
            this.HourCombo.FormattingEnabled = true;
            this.HourCombo.Location = new System.Drawing.Point(255, 3);
            this.HourCombo.Name = "HourCombo";
            this.HourCombo.Size = new System.Drawing.Size(40, 20);
            this.HourCombo.TabIndex = 5;
            this.HourCombo.SelectedValueChanged += new System.EventHandler(this.HourCombo_SelectedValueChanged);
            // 
            // DayLabel
            // 
            this.DayLabel.AutoSize = true;
            this.DayLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DayLabel.Location = new System.Drawing.Point(238, 9);
            this.DayLabel.Name = "DayLabel";
            this.DayLabel.Size = new System.Drawing.Size(18, 12);
            this.DayLabel.TabIndex = 26;
            this.DayLabel.Text = "日";
            // 
            // DayCombo
            // 
            this.DayCombo.FormattingEnabled = true;
            this.DayCombo.Location = new System.Drawing.Point(197, 3);
            this.DayCombo.Name = "DayCombo";
            this.DayCombo.Size = new System.Drawing.Size(40, 20);
            this.DayCombo.TabIndex = 4;
            this.DayCombo.SelectedValueChanged += new System.EventHandler(this.DayCombo_SelectedValueChanged);
            // 
            // MonthLabel
            // 
            this.MonthLabel.AutoSize = true;
            this.MonthLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.MonthLabel.Location = new System.Drawing.Point(179, 9);
            this.MonthLabel.Name = "MonthLabel";
            this.MonthLabel.Size = new System.Drawing.Size(18, 12);
            this.MonthLabel.TabIndex = 24;
            this.MonthLabel.Text = "月";
            // 
            // YearLabel
            // 
            this.YearLabel.AutoSize = true;
            this.YearLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.YearLabel.Location = new System.Drawing.Point(114, 9);
            this.YearLabel.Name = "YearLabel";
            this.YearLabel.Size = new System.Drawing.Size(18, 12);
            this.YearLabel.TabIndex = 23;
            this.YearLabel.Text = "年";
            // 
            // MonthCombo
            // 
            this.MonthCombo.FormattingEnabled = true;
            this.MonthCombo.Location = new System.Drawing.Point(132, 3);
            this.MonthCombo.MaxDropDownItems = 12;
            this.MonthCombo.Name = "MonthCombo";
            this.MonthCombo.Size = new System.Drawing.Size(46, 20);
            this.MonthCombo.TabIndex = 3;
            this.MonthCombo.SelectedValueChanged += new System.EventHandler(this.MonthCombo_SelectedValueChanged);
            // 
            // YearCombo
            // 
            this.YearCombo.FormattingEnabled = true;
            this.YearCombo.Location = new System.Drawing.Point(58, 3);
            this.YearCombo.Name = "YearCombo";
            this.YearCombo.Size = new System.Drawing.Size(55, 20);
            this.YearCombo.TabIndex = 2;
            this.YearCombo.SelectedValueChanged += new System.EventHandler(this.YearCombo_SelectedValueChanged);
            // 
            // CurrentNextButton
            // 
            this.CurrentNextButton.Location = new System.Drawing.Point(372, 1);
            this.CurrentNextButton.Name = "CurrentNextButton";
            this.CurrentNextButton.Size = new System.Drawing.Size(51, 23);
            this.CurrentNextButton.TabIndex = 7;
            this.CurrentNextButton.Text = "翌日→";
            this.CurrentNextButton.UseVisualStyleBackColor = true;
            this.CurrentNextButton.Click += new System.EventHandler(this.CurrentNextButton_Click);
            // 
            // CurrentPrevButton
            // 
            this.CurrentPrevButton.Location = new System.Drawing.Point(3, 1);
            this.CurrentPrevButton.Name = "CurrentPrevButton";
            this.CurrentPrevButton.Size = new System.Drawing.Size(51, 23);
            this.CurrentPrevButton.TabIndex = 1;
            this.CurrentPrevButton.Text = "←前日";
            this.CurrentPrevButton.UseVisualStyleBackColor = true;
            this.CurrentPrevButton.Click += new System.EventHandler(this.CurrentPrevButton_Click);
            // 
            // MinuteLabel
            // 
            this.MinuteLabel.AutoSize = true;
            this.MinuteLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.MinuteLabel.Location = new System.Drawing.Point(355, 9);
            this.MinuteLabel.Name = "MinuteLabel";
            this.MinuteLabel.Size = new System.Drawing.Size(18, 12);
            this.MinuteLabel.TabIndex = 30;
            this.MinuteLabel.Text = "分";
            // 
            // MinuteCombo
            // 
            this.MinuteCombo.FormattingEnabled = true;
            this.MinuteCombo.Location = new System.Drawing.Point(314, 3);
            this.MinuteCombo.Name = "MinuteCombo";
            this.MinuteCombo.Size = new System.Drawing.Size(40, 20);
            this.MinuteCombo.TabIndex = 6;
            this.MinuteCombo.SelectedValueChanged += new System.EventHandler(this.MinuteCombo_SelectedValueChanged);
            // 
            // toolTip
            // 
            this.toolTip.AutoPopDelay = 5000;
            this.toolTip.InitialDelay = 500;
            this.toolTip.ReshowDelay = 100;
            // 
            // DateStateControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.MinuteLabel);
            this.Controls.Add(this.MinuteCombo);
            this.Controls.Add(this.HourLabel);
            this.Controls.Add(this.HourCombo);
            this.Controls.Add(this.DayLabel);
            this.Controls.Add(this.DayCombo);
            this.Controls.Add(this.MonthLabel);
            this.Controls.Add(this.YearLabel);
            this.Controls.Add(this.MonthCombo);
            this.Controls.Add(this.YearCombo);
            this.Controls.Add(this.CurrentNextButton);
            this.Controls.Add(this.CurrentPrevButton);
            this.Name = "DateStateControl";
            this.Size = new System.Drawing.Size(425, 28);
            this.Load += new System.EventHandler(this.DateStateControl_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label HourLabel;
        private System.Windows.Forms.ComboBox HourCombo;
        private System.Windows.Forms.Label DayLabel;
        private System.Windows.Forms.ComboBox DayCombo;
        private System.Windows.Forms.Label MonthLabel;
        private System.Windows.Forms.Label YearLabel;
        private System.Windows.Forms.ComboBox MonthCombo;
        private System.Windows.Forms.ComboBox YearCombo;
        private System.Windows.Forms.Button CurrentNextButton;
        private System.Windows.Forms.Button CurrentPrevButton;
        private System.Windows.Forms.Label MinuteLabel;
        private System.Windows.Forms.ComboBox MinuteCombo;
        private System.Windows.Forms.ToolTip toolTip;

    }
}
