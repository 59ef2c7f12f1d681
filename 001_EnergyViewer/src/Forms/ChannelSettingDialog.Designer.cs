namespace EnergyViewer.Forms
{
    partial class ChannelSettingDialog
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

        #region Windows フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            this.ChannelGrid = new System.Windows.Forms.DataGridView();
            this.ChannelTitleLabel = new System.Windows.Forms.Label();
            this.CloseButton = new System.Windows.Forms.Button();
            this.OkButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.ChannelGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // ChannelGrid
            // 
            this.ChannelGrid.AllowUserToAddRows = false;
            this.ChannelGrid.AllowUserToDeleteRows = false;
            this.ChannelGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ChannelGrid.Location = new System.Drawing.Point(23, 33);
            this.ChannelGrid.Name = "ChannelGrid";
            this.ChannelGrid.RowHeadersVisible = false;
            this.ChannelGrid.RowTemplate.Height = 21;
            this.ChannelGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.ChannelGrid.Size = new System.Drawing.Size(510, 184);
            this.ChannelGrid.TabIndex = 16;
            this.ChannelGrid.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.ChannelGrid_CellEndEdit);
            this.ChannelGrid.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.ChannelGrid_EditingControlShowing);
            this.ChannelGrid.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.ChannelGrid_DataError);
            this.ChannelGrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.OnKeyPress);
            // 
            // ChannelTitleLabel
            // 
            this.ChannelTitleLabel.AutoSize = true;
            this.ChannelTitleLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ChannelTitleLabel.Location = new System.Drawing.Point(21, 18);
            this.ChannelTitleLabel.Name = "ChannelTitleLabel";
            this.ChannelTitleLabel.Size = new System.Drawing.Size(81, 12);
            this.ChannelTitleLabel.TabIndex = 17;
            this.ChannelTitleLabel.Text = "チャンネル設定：";
            // 
            // CloseButton
            // 
            this.CloseButton.Location = new System.Drawing.Point(451, 223);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(80, 25);
            this.CloseButton.TabIndex = 19;
            this.CloseButton.Text = "キャンセル";
            this.CloseButton.UseVisualStyleBackColor = true;
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            // 
            // OkButton
            // 
            this.OkButton.Location = new System.Drawing.Point(365, 223);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(80, 25);
            this.OkButton.TabIndex = 18;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            // 
            // ChannelSettingDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(560, 271);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.ChannelTitleLabel);
            this.Controls.Add(this.ChannelGrid);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ChannelSettingDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "チャンネル設定画面";
            this.Shown += new System.EventHandler(this.ChannelSettingDialog_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ChannelGrid)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.DataGridView ChannelGrid;
        private System.Windows.Forms.Label ChannelTitleLabel;
        private System.Windows.Forms.Button CloseButton;
        private System.Windows.Forms.Button OkButton;
    }
}
