namespace EnergyViewer.Forms
{
    partial class SummaryDialog
    {
        /// <summary>
        /// 必要なデザイナ変数です。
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

        #region Windows フォーム デザイナで生成されたコード

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ExecButton = new System.Windows.Forms.Button();
            this.CloseButton = new System.Windows.Forms.Button();
            this.SummaryGrid = new System.Windows.Forms.DataGridView();
            this.GridContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.CheckOnMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.CheckOffMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.StatusStripSummary = new System.Windows.Forms.StatusStrip();
            this.ProgressBar = new System.Windows.Forms.ToolStripProgressBar();
            this.StatusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.TitleLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.SummaryGrid)).BeginInit();
            this.GridContextMenu.SuspendLayout();
            this.StatusStripSummary.SuspendLayout();
            this.SuspendLayout();
            // 
            // ExecButton
            // 
            this.ExecButton.Location = new System.Drawing.Point(400, 321);
            this.ExecButton.Name = "ExecButton";
            this.ExecButton.Size = new System.Drawing.Size(115, 25);
            this.ExecButton.TabIndex = 3;
            this.ExecButton.Text = "集計開始";
            this.ExecButton.UseVisualStyleBackColor = true;
            this.ExecButton.Click += new System.EventHandler(this.ExecButton_Click);
            // 
            // CloseButton
            // 
            this.CloseButton.Location = new System.Drawing.Point(527, 321);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(115, 25);
            this.CloseButton.TabIndex = 4;
            this.CloseButton.Text = "キャンセル";
            this.CloseButton.UseVisualStyleBackColor = true;
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            // 
            // SummaryGrid
            // 
            this.SummaryGrid.AllowUserToAddRows = false;
            this.SummaryGrid.AllowUserToDeleteRows = false;
            this.SummaryGrid.AllowUserToResizeRows = false;
            this.SummaryGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.SummaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.SummaryGrid.ContextMenuStrip = this.GridContextMenu;
            this.SummaryGrid.Location = new System.Drawing.Point(18, 37);
            this.SummaryGrid.Name = "SummaryGrid";
            this.SummaryGrid.RowHeadersVisible = false;
            this.SummaryGrid.RowTemplate.Height = 21;
            this.SummaryGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.SummaryGrid.Size = new System.Drawing.Size(624, 278);
            this.SummaryGrid.TabIndex = 2;
            // 
            // GridContextMenu
            // 
            this.GridContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.CheckOnMenuItem,
            this.CheckOffMenuItem});
            this.GridContextMenu.Name = "GridContextMenu";
            this.GridContextMenu.Size = new System.Drawing.Size(172, 48);
            // 
            // CheckOnMenuItem
            // 
            this.CheckOnMenuItem.Name = "CheckOnMenuItem";
            this.CheckOnMenuItem.Size = new System.Drawing.Size(171, 22);
            this.CheckOnMenuItem.Text = "選択行のチェック";
            this.CheckOnMenuItem.Click += new System.EventHandler(this.CheckOnMenuItem_Click);
            // 
            // CheckOffMenuItem
            // 
            this.CheckOffMenuItem.Name = "CheckOffMenuItem";
            this.CheckOffMenuItem.Size = new System.Drawing.Size(171, 22);
            this.CheckOffMenuItem.Text = "選択行のチェック解除";
            this.CheckOffMenuItem.Click += new System.EventHandler(this.CheckOffMenuItem_Click);
            // 
            // StatusStripSummary
            // 
            this.StatusStripSummary.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ProgressBar,
            this.StatusLabel});
            this.StatusStripSummary.Location = new System.Drawing.Point(0, 360);
            this.StatusStripSummary.Name = "StatusStripSummary";
            this.StatusStripSummary.Size = new System.Drawing.Size(662, 22);
            this.StatusStripSummary.SizingGrip = false;
            this.StatusStripSummary.TabIndex = 19;
            // 
            // ProgressBar
            // 
            this.ProgressBar.Margin = new System.Windows.Forms.Padding(1, 3, 5, 3);
            this.ProgressBar.Name = "ProgressBar";
            this.ProgressBar.Size = new System.Drawing.Size(100, 16);
            // 
            // StatusLabel
            // 
            this.StatusLabel.Margin = new System.Windows.Forms.Padding(0, 3, 10, 2);
            this.StatusLabel.Name = "StatusLabel";
            this.StatusLabel.Padding = new System.Windows.Forms.Padding(0, 0, 10, 0);
            this.StatusLabel.Size = new System.Drawing.Size(21, 17);
            this.StatusLabel.Text = "...";
            this.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TitleLabel
            // 
            this.TitleLabel.AutoSize = true;
            this.TitleLabel.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.TitleLabel.Location = new System.Drawing.Point(16, 22);
            this.TitleLabel.Name = "TitleLabel";
            this.TitleLabel.Size = new System.Drawing.Size(59, 12);
            this.TitleLabel.TabIndex = 1;
            this.TitleLabel.Text = "集計対象：";
            // 
            // SummaryDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(662, 382);
            this.Controls.Add(this.StatusStripSummary);
            this.Controls.Add(this.TitleLabel);
            this.Controls.Add(this.ExecButton);
            this.Controls.Add(this.SummaryGrid);
            this.Controls.Add(this.CloseButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SummaryDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "集計対象選択";
            this.Shown += new System.EventHandler(this.Form_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SummaryDialog_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.SummaryGrid)).EndInit();
            this.GridContextMenu.ResumeLayout(false);
            this.StatusStripSummary.ResumeLayout(false);
            this.StatusStripSummary.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button ExecButton;
        private System.Windows.Forms.Button CloseButton;
        private System.Windows.Forms.DataGridView SummaryGrid;
        private System.Windows.Forms.StatusStrip StatusStripSummary;
        private System.Windows.Forms.ToolStripProgressBar ProgressBar;
        private System.Windows.Forms.ToolStripStatusLabel StatusLabel;
        private System.Windows.Forms.ContextMenuStrip GridContextMenu;
        private System.Windows.Forms.ToolStripMenuItem CheckOnMenuItem;
        private System.Windows.Forms.ToolStripMenuItem CheckOffMenuItem;
        private System.Windows.Forms.Label TitleLabel;
    }
}
