using System.ComponentModel;

namespace EnergyViewer.Forms
{
    partial class SettingDialog
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private IContainer components = null;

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

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SettingDialog));
            this.PriceRatePanel = new System.Windows.Forms.Panel();
            this.PriceRateTaniTextBox = new System.Windows.Forms.TextBox();
            this.PriceRateTaniLabel = new System.Windows.Forms.Label();
            this.PriceRateKWHLabel = new System.Windows.Forms.Label();
            this.PriceRateTextBox = new System.Windows.Forms.TextBox();
            this.PriceRateLabel = new System.Windows.Forms.Label();
            this.PriceRateTitleLabel = new System.Windows.Forms.Label();
            this.EncodePanel = new System.Windows.Forms.Panel();
            this.CO2RateKgKwhLabel = new System.Windows.Forms.Label();
            this.CO2RateTextBox = new System.Windows.Forms.TextBox();
            this.CO2RateLabel = new System.Windows.Forms.Label();
            this.CO2RateTitleLabel = new System.Windows.Forms.Label();
            this.CloseButton = new System.Windows.Forms.Button();
            this.OkButton = new System.Windows.Forms.Button();
            this.ChannelButton = new System.Windows.Forms.Button();
            this.DataTypeButton = new System.Windows.Forms.Button();
            this.ImportSettingsButton = new System.Windows.Forms.Button();
            this.CSVButton = new System.Windows.Forms.Button();
            this.PriceRatePanel.SuspendLayout();
            this.EncodePanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // PriceRatePanel
            // 
            this.PriceRatePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.PriceRatePanel.Controls.Add(this.PriceRateTaniTextBox);
            this.PriceRatePanel.Controls.Add(this.PriceRateTaniLabel);
            this.PriceRatePanel.Controls.Add(this.PriceRateKWHLabel);
            this.PriceRatePanel.Controls.Add(this.PriceRateTextBox);
            this.PriceRatePanel.Controls.Add(this.PriceRateLabel);
            this.PriceRatePanel.Controls.Add(this.PriceRateTitleLabel);
            this.PriceRatePanel.Location = new System.Drawing.Point(12, 12);
            this.PriceRatePanel.Name = "PriceRatePanel";
            this.PriceRatePanel.Size = new System.Drawing.Size(534, 32);
            this.PriceRatePanel.TabIndex = 0;
            // 
            // PriceRateTaniTextBox
            // 
            this.PriceRateTaniTextBox.Location = new System.Drawing.Point(408, 6);
            this.PriceRateTaniTextBox.Name = "PriceRateTaniTextBox";
            this.PriceRateTaniTextBox.Size = new System.Drawing.Size(106, 19);
            this.PriceRateTaniTextBox.TabIndex = 1;
            this.PriceRateTaniTextBox.Text = "円";
            // 
            // PriceRateTaniLabel
            // 
            this.PriceRateTaniLabel.AutoSize = true;
            this.PriceRateTaniLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PriceRateTaniLabel.Location = new System.Drawing.Point(365, 9);
            this.PriceRateTaniLabel.Name = "PriceRateTaniLabel";
            this.PriceRateTaniLabel.Size = new System.Drawing.Size(35, 12);
            this.PriceRateTaniLabel.TabIndex = 8;
            this.PriceRateTaniLabel.Text = "単位：";
            // 
            // PriceRateKWHLabel
            // 
            this.PriceRateKWHLabel.AutoSize = true;
            this.PriceRateKWHLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PriceRateKWHLabel.Location = new System.Drawing.Point(313, 9);
            this.PriceRateKWHLabel.Name = "PriceRateKWHLabel";
            this.PriceRateKWHLabel.Size = new System.Drawing.Size(32, 12);
            this.PriceRateKWHLabel.TabIndex = 7;
            this.PriceRateKWHLabel.Text = "/kWh";
            // 
            // PriceRateTextBox
            // 
            this.PriceRateTextBox.Location = new System.Drawing.Point(207, 6);
            this.PriceRateTextBox.MaxLength = 10;
            this.PriceRateTextBox.Name = "PriceRateTextBox";
            this.PriceRateTextBox.Size = new System.Drawing.Size(100, 19);
            this.PriceRateTextBox.TabIndex = 0;
            this.PriceRateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.PriceRateTextBox.KeyPress += OnKeyPress;
            // 
            // PriceRateLabel
            // 
            this.PriceRateLabel.AutoSize = true;
            this.PriceRateLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PriceRateLabel.Location = new System.Drawing.Point(144, 9);
            this.PriceRateLabel.Name = "PriceRateLabel";
            this.PriceRateLabel.Size = new System.Drawing.Size(47, 12);
            this.PriceRateLabel.TabIndex = 3;
            this.PriceRateLabel.Text = "設定値：";
            // 
            // PriceRateTitleLabel
            // 
            this.PriceRateTitleLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PriceRateTitleLabel.Location = new System.Drawing.Point(12, 9);
            this.PriceRateTitleLabel.Name = "PriceRateTitleLabel";
            this.PriceRateTitleLabel.Size = new System.Drawing.Size(120, 12);
            this.PriceRateTitleLabel.TabIndex = 2;
            this.PriceRateTitleLabel.Text = "料金換算係数設定：";
            // 
            // EncodePanel
            // 
            this.EncodePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.EncodePanel.Controls.Add(this.CO2RateKgKwhLabel);
            this.EncodePanel.Controls.Add(this.CO2RateTextBox);
            this.EncodePanel.Controls.Add(this.CO2RateLabel);
            this.EncodePanel.Controls.Add(this.CO2RateTitleLabel);
            this.EncodePanel.Location = new System.Drawing.Point(12, 54);
            this.EncodePanel.Name = "EncodePanel";
            this.EncodePanel.Size = new System.Drawing.Size(370, 32);
            this.EncodePanel.TabIndex = 1;
            // 
            // CO2RateKgKwhLabel
            // 
            this.CO2RateKgKwhLabel.AutoSize = true;
            this.CO2RateKgKwhLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.CO2RateKgKwhLabel.Location = new System.Drawing.Point(313, 9);
            this.CO2RateKgKwhLabel.Name = "CO2RateKgKwhLabel";
            this.CO2RateKgKwhLabel.Size = new System.Drawing.Size(44, 12);
            this.CO2RateKgKwhLabel.TabIndex = 7;
            this.CO2RateKgKwhLabel.Text = "kg/kWh";
            // 
            // CO2RateTextBox
            // 
            this.CO2RateTextBox.Location = new System.Drawing.Point(207, 6);
            this.CO2RateTextBox.MaxLength = 10;
            this.CO2RateTextBox.Name = "CO2RateTextBox";
            this.CO2RateTextBox.Size = new System.Drawing.Size(100, 19);
            this.CO2RateTextBox.TabIndex = 0;
            this.CO2RateTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.CO2RateTextBox.KeyPress += OnKeyPress;
            // 
            // CO2RateLabel
            // 
            this.CO2RateLabel.AutoSize = true;
            this.CO2RateLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.CO2RateLabel.Location = new System.Drawing.Point(144, 9);
            this.CO2RateLabel.Name = "CO2RateLabel";
            this.CO2RateLabel.Size = new System.Drawing.Size(47, 12);
            this.CO2RateLabel.TabIndex = 3;
            this.CO2RateLabel.Text = "設定値：";
            // 
            // CO2RateTitleLabel
            // 
            this.CO2RateTitleLabel.AutoSize = true;
            this.CO2RateTitleLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.CO2RateTitleLabel.Location = new System.Drawing.Point(12, 9);
            this.CO2RateTitleLabel.Name = "CO2RateTitleLabel";
            this.CO2RateTitleLabel.Size = new System.Drawing.Size(105, 12);
            this.CO2RateTitleLabel.TabIndex = 2;
            this.CO2RateTitleLabel.Text = "CO2換算係数設定：";
            // 
            // CloseButton
            // 
            this.CloseButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CloseButton.Location = new System.Drawing.Point(471, 146);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(85, 25);
            this.CloseButton.TabIndex = 7;
            this.CloseButton.Text = "キャンセル";
            this.CloseButton.UseVisualStyleBackColor = true;
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            // 
            // OkButton
            // 
            this.OkButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OkButton.Location = new System.Drawing.Point(380, 146);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(85, 25);
            this.OkButton.TabIndex = 6;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            // 
            // ChannelButton
            // 
            this.ChannelButton.Location = new System.Drawing.Point(142, 106);
            this.ChannelButton.Name = "ChannelButton";
            this.ChannelButton.Size = new System.Drawing.Size(125, 25);
            this.ChannelButton.TabIndex = 3;
            this.ChannelButton.Text = "チャネル設定";
            this.ChannelButton.UseVisualStyleBackColor = true;
            this.ChannelButton.Click += new System.EventHandler(this.ChannelButton_Click);
            // 
            // DataTypeButton
            // 
            this.DataTypeButton.Location = new System.Drawing.Point(11, 106);
            this.DataTypeButton.Name = "DataTypeButton";
            this.DataTypeButton.Size = new System.Drawing.Size(125, 25);
            this.DataTypeButton.TabIndex = 2;
            this.DataTypeButton.Text = "データ種別設定";
            this.DataTypeButton.UseVisualStyleBackColor = true;
            this.DataTypeButton.Click += new System.EventHandler(this.DataTypeButton_Click);
            // 
            // ImportSettingsButton
            // 
            this.ImportSettingsButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.ImportSettingsButton.Location = new System.Drawing.Point(12, 148);
            this.ImportSettingsButton.Name = "ImportSettingsButton";
            this.ImportSettingsButton.Size = new System.Drawing.Size(125, 23);
            this.ImportSettingsButton.TabIndex = 5;
            this.ImportSettingsButton.Text = "他DBの設定を適用";
            this.ImportSettingsButton.UseVisualStyleBackColor = true;
            this.ImportSettingsButton.Click += new System.EventHandler(this.btnImportSettings_Click);
            // 
            // CSVButton
            // 
            this.CSVButton.Location = new System.Drawing.Point(273, 106);
            this.CSVButton.Name = "CSVButton";
            this.CSVButton.Size = new System.Drawing.Size(137, 25);
            this.CSVButton.TabIndex = 4;
            this.CSVButton.Text = "CSV出力設定";
            this.CSVButton.UseVisualStyleBackColor = true;
            this.CSVButton.Click += new System.EventHandler(this.CSVButton_Click);
            // 
            // SettingDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(564, 183);
            this.Controls.Add(this.CSVButton);
            this.Controls.Add(this.ImportSettingsButton);
            this.Controls.Add(this.DataTypeButton);
            this.Controls.Add(this.ChannelButton);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.EncodePanel);
            this.Controls.Add(this.PriceRatePanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SettingDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "設定画面";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SettingDialog_FormClosing);
            this.PriceRatePanel.ResumeLayout(false);
            this.PriceRatePanel.PerformLayout();
            this.EncodePanel.ResumeLayout(false);
            this.EncodePanel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel PriceRatePanel;
        private System.Windows.Forms.TextBox PriceRateTextBox;
        private System.Windows.Forms.Label PriceRateLabel;
        private System.Windows.Forms.Label PriceRateTitleLabel;
        private System.Windows.Forms.TextBox PriceRateTaniTextBox;
        private System.Windows.Forms.Label PriceRateTaniLabel;
        private System.Windows.Forms.Label PriceRateKWHLabel;
        private System.Windows.Forms.Panel EncodePanel;
        private System.Windows.Forms.Label CO2RateKgKwhLabel;
        private System.Windows.Forms.TextBox CO2RateTextBox;
        private System.Windows.Forms.Label CO2RateLabel;
        private System.Windows.Forms.Label CO2RateTitleLabel;
        private System.Windows.Forms.Button CloseButton;
        private System.Windows.Forms.Button OkButton;
        private System.Windows.Forms.Button ChannelButton;
        private System.Windows.Forms.Button DataTypeButton;
        private System.Windows.Forms.Button ImportSettingsButton;
        private System.Windows.Forms.Button CSVButton;

    }
}
