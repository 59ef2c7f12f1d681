namespace EnergyViewer.Forms
{
    partial class DatatypeSettingDialog
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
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
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.DatatypeGrid = new System.Windows.Forms.DataGridView();
            this.GridContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.DeleteMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.DatatypeTitleLabel = new System.Windows.Forms.Label();
            this.CloseButton = new System.Windows.Forms.Button();
            this.OkButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.DatatypeGrid)).BeginInit();
            this.GridContextMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // DatatypeGrid
            // 
            this.DatatypeGrid.AllowUserToAddRows = false;
            this.DatatypeGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.DatatypeGrid.ContextMenuStrip = this.GridContextMenu;
            this.DatatypeGrid.Location = new System.Drawing.Point(12, 22);
            this.DatatypeGrid.Name = "DatatypeGrid";
            this.DatatypeGrid.RowHeadersVisible = false;
            this.DatatypeGrid.RowTemplate.Height = 21;
            this.DatatypeGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.DatatypeGrid.Size = new System.Drawing.Size(530, 363);
            this.DatatypeGrid.TabIndex = 16;
            this.DatatypeGrid.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.DatatypeGrid_EditingControlShowing);
            this.DatatypeGrid.CurrentCellDirtyStateChanged += new System.EventHandler(this.DatatypeGrid_CurrentCellDirtyStateChanged);
            // 
            // GridContextMenu
            // 
            this.GridContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.DeleteMenuItem});
            this.GridContextMenu.Name = "GridContextMenu";
            this.GridContextMenu.Size = new System.Drawing.Size(95, 26);
            // 
            // DeleteMenuItem
            // 
            this.DeleteMenuItem.Name = "DeleteMenuItem";
            this.DeleteMenuItem.Size = new System.Drawing.Size(94, 22);
            this.DeleteMenuItem.Text = "削除";
            this.DeleteMenuItem.Click += new System.EventHandler(this.DeleteMenuItem_Click);
            // 
            // DatatypeTitleLabel
            // 
            this.DatatypeTitleLabel.AutoSize = true;
            this.DatatypeTitleLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DatatypeTitleLabel.Location = new System.Drawing.Point(6, 7);
            this.DatatypeTitleLabel.Name = "DatatypeTitleLabel";
            this.DatatypeTitleLabel.Size = new System.Drawing.Size(87, 12);
            this.DatatypeTitleLabel.TabIndex = 17;
            this.DatatypeTitleLabel.Text = "データ種別設定：";
            // 
            // CloseButton
            // 
            this.CloseButton.Location = new System.Drawing.Point(460, 391);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(79, 25);
            this.CloseButton.TabIndex = 19;
            this.CloseButton.Text = "キャンセル";
            this.CloseButton.UseVisualStyleBackColor = true;
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            // 
            // OkButton
            // 
            this.OkButton.Location = new System.Drawing.Point(374, 391);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(79, 25);
            this.OkButton.TabIndex = 18;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            this.OkButton.Click += new System.EventHandler(this.OkButton_Click);
            // 
            // DatatypeSettingDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(559, 428);
            this.Controls.Add(this.DatatypeTitleLabel);
            this.Controls.Add(this.DatatypeGrid);
            this.Controls.Add(this.OkButton);
            this.Controls.Add(this.CloseButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DatatypeSettingDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "データ種別設定画面";
            this.Shown += new System.EventHandler(this.DatatypeSettingDialog_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.DatatypeGrid)).EndInit();
            this.GridContextMenu.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.DataGridView DatatypeGrid;
        private System.Windows.Forms.Label DatatypeTitleLabel;
        private System.Windows.Forms.Button CloseButton;
        private System.Windows.Forms.Button OkButton;
        private System.Windows.Forms.ContextMenuStrip GridContextMenu;
        private System.Windows.Forms.ToolStripMenuItem DeleteMenuItem;
    }
}
