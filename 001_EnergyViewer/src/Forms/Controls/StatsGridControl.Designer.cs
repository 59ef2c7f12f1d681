using System;
using System.Drawing;
using System.Windows.Forms;

namespace EnergyViewer.Forms.Controls
{
    public class StatsGridControl : UserControl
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

        #region コンポーネント デザイナで生成されたコード

        /// <summary> 
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.StatsGrid = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.StatsGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // StatsGrid
            // 
            this.StatsGrid.AllowUserToAddRows = false;
            this.StatsGrid.AllowUserToDeleteRows = false;
            this.StatsGrid.BackgroundColor = System.Drawing.Color.White;
            this.StatsGrid.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.StatsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.StatsGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.StatsGrid.Location = new System.Drawing.Point(0, 0);
            this.StatsGrid.Name = "StatsGrid";
            this.StatsGrid.RowHeadersVisible = false;
            this.StatsGrid.RowTemplate.Height = 21;
            this.StatsGrid.ShowRowErrors = false;
            this.StatsGrid.Size = new System.Drawing.Size(470, 91);
            this.StatsGrid.TabIndex = 18;
            this.StatsGrid.Scroll += new System.Windows.Forms.ScrollEventHandler(this.StatsGrid_Scroll);
            this.StatsGrid.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.StatsGrid_CellPainting);
            this.StatsGrid.ColumnWidthChanged += new System.Windows.Forms.DataGridViewColumnEventHandler(this.StatsGrid_ColumnWidthChanged);
            this.StatsGrid.SelectionChanged += new System.EventHandler(this.StatsGrid_SelectionChanged);
            // 
            // StatsGridControl
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.Controls.Add(this.StatsGrid);
            this.Name = "StatsGridControl";
            this.Size = new System.Drawing.Size(470, 91);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.StatsGridControl_Paint);
            ((System.ComponentModel.ISupportInitialize)(this.StatsGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView StatsGrid;
        private string TOTAL_INIT_VALUE = "-------";
        private string TOTAL_INIT_VALUE_SHORT = "----";

        /// <summary>
        /// 列挙型：グリッドビューの列の列挙
        /// </summary>
        private enum ValueColumns
        {
            TypeName = 0,
            Label = 1,
            Value = 2,
            Tani = 3,
            Count = 4,
        }


        /// <summary>
        /// 統計情報コントロールのコンストラクタ
        /// </summary>
        public StatsGridControl()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// SelectionChanged時のイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StatsGrid_SelectionChanged(object sender, EventArgs e)
        {
            if (this.StatsGrid.CurrentCell == null)
            {
                return;
            }
            this.StatsGrid.Rows[this.StatsGrid.CurrentCell.RowIndex].Selected = false;
        }

        /// <summary>
        /// セル描画時に1列目の値を行全体に結合して描画する
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StatsGrid_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            e.Handled = false;

            DataGridView dgv = sender as DataGridView;
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
            {
                return;
            }
            if (e.ColumnIndex == 0
                && !string.IsNullOrEmpty(e.FormattedValue.ToString()))
            {
                Rectangle r = e.CellBounds;
                string label = "";

                //最初のセルを結合
                //セル幅合計
                r.Width = 0;
                foreach (DataGridViewColumn column in dgv.Columns)
                {
                    r.Width += column.Width;
                }
                label = e.FormattedValue.ToString();

                e.Graphics.FillRectangle(new SolidBrush(e.CellStyle.BackColor), r);
                TextRenderer.DrawText(e.Graphics, label, e.CellStyle.Font, r, e.CellStyle.ForeColor,
                    TextFormatFlags.WordEllipsis);

                e.Handled = true;
            }
            else
            {
                //1列目にデータが無かったら結合しない
                DataGridViewCell firstCell = dgv[0, e.RowIndex];
                if (e.ColumnIndex != 0 && !string.IsNullOrEmpty(firstCell.FormattedValue.ToString()))
                {
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// グリッド情報を定義する
        /// </summary>
        /// <param name="backColor">Gridタブで使用している背景色</param>
        private void InitializeGrid(Color backColor)
        {
            //クリア
            StatsGrid.Rows.Clear();
            StatsGrid.Columns.Clear();

            //グリッド表示情報
            StatsGrid.CellBorderStyle = DataGridViewCellBorderStyle.None;
            StatsGrid.ColumnHeadersVisible = false;     //ColumHeaderを非表示
            StatsGrid.BackgroundColor = backColor;      //背景色

            //セルのスタイルを作成
            DataGridViewCellStyle style = new DataGridViewCellStyle();

            //フォントスタイルの設定
            style.Font = new Font("MS UI Gothic", 12F, FontStyle.Bold);
            style.BackColor = backColor;
            // An unset text colour is drawn transparent under Mono; black as Windows draws it.
            style.ForeColor = Color.Black;
            //デフォルトのスタイルを変更
            StatsGrid.DefaultCellStyle = style;

            //列の追加
            //タイプ名
            StatsGrid.Columns.Add("", "");
            //ラベル
            StatsGrid.Columns.Add("", "");
            //値
            StatsGrid.Columns.Add("", "");
            //単位
            StatsGrid.Columns.Add("", "");

            //列の設定
            //タイプ
            StatsGrid.Columns[(int)ValueColumns.TypeName].Width = 30;
            StatsGrid.Columns[(int)ValueColumns.TypeName].ReadOnly = true;

            //ラベル
            StatsGrid.Columns[(int)ValueColumns.Label].Width = 130;
            StatsGrid.Columns[(int)ValueColumns.Label].ReadOnly = true;

            //値
            StatsGrid.Columns[(int)ValueColumns.Value].Width = 150;
            StatsGrid.Columns[(int)ValueColumns.Value].ReadOnly = true;

            //単位
            StatsGrid.Columns[(int)ValueColumns.Tani].Width = 135;
            StatsGrid.Columns[(int)ValueColumns.Tani].ReadOnly = true;

            StatsGrid.MultiSelect = false;
            StatsGrid.AllowUserToResizeRows = false;
            StatsGrid.AllowUserToResizeColumns = false;

            this.SetGridInitValue();
        }

        /// <summary>
        /// グリッドに初期値を設定する
        /// </summary>
        private void SetGridInitValue()
        {
            StatsGrid.Rows.Clear();

            for (int i = 0; i < 4; i++)
            {
                //TypeNameは1行目のみ設定する。
                string[] initData;
                if (i == 0)
                {
                    initData = new String[] { this.TOTAL_INIT_VALUE, this.TOTAL_INIT_VALUE, this.TOTAL_INIT_VALUE, this.TOTAL_INIT_VALUE_SHORT };
                }
                else
                {
                    initData = new String[] { "", this.TOTAL_INIT_VALUE, this.TOTAL_INIT_VALUE, this.TOTAL_INIT_VALUE_SHORT };
                }
                StatsGrid.Rows.Add(initData);
                this.SetGridProperty(i);
            }
        }

        /// <summary>
        /// 行のプロパティを設定する
        /// </summary>
        /// <param name="row">行</param>
        private void SetGridProperty(int row)
        {
            StatsGrid.Rows[row].Height = 22;
            StatsGrid[(int)ValueColumns.TypeName, row].Style.WrapMode = DataGridViewTriState.True;
            StatsGrid[(int)ValueColumns.TypeName, row].Style.Font =
                new Font("MS UI Gothic", 12F, FontStyle.Bold);
            StatsGrid[(int)ValueColumns.Value, row].Style.Alignment = DataGridViewContentAlignment.MiddleRight;
        }


        #region 公開プロパティ

        /// <summary>
        /// グリッドの背景色
        /// </summary>
        public Color GridBackColor
        {
            set
            {
                this.InitializeGrid(value);
            }
        }

        /// <summary>
        /// 統計情報をグリッドに設定する
        /// </summary>
        /// <param name="param">グラフのパラメータ</param>
        public void SetData(Common.GraphParam param)
        {
            int firstDisplayedIndex = this.StatsGrid.FirstDisplayedScrollingRowIndex;
            StatsGrid.Rows.Clear();

            int count = 0;

            for (int i = 0; i < 2; i++)
            {
                string axisDatatypeId = param.GraphState.AxisStateList[i].DatatypeId;

                //統計情報を設定
                foreach (string typeName in param.StatsData.Keys)
                {
                    Common.GraphStats stats = param.StatsData[typeName];

                    //グラフ中であったら
                    if (stats.DataTypeId == axisDatatypeId)
                    {
                        //チェックが入っていないデータは処理しない
                        if (!stats.Check)
                        {
                            continue;
                        }

                        count++;

                        Common.GraphAxisState state = param.GraphState.GetAxisState(stats.DataTypeId);

                        object[] row = new object[StatsGridControl.ValueColumns.Count.GetHashCode()];
                        row[(int)ValueColumns.TypeName] = stats.Label;
                        row[(int)ValueColumns.Label] = "";
                        row[(int)ValueColumns.Value] = "";
                        row[(int)ValueColumns.Tani] = "";

                        StatsGrid.Rows.Add(row);
                        this.SetGridProperty(StatsGrid.Rows.Count - 1);
                        row[(int)ValueColumns.TypeName] = "";

                        //エネルギーデータの場合、金額、CO2も表示
                        if (state.IsEnergy)
                        {
                            //合計値表示
                            row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_TOTAL_LBL;
                            row[(int)ValueColumns.Value] = stats.SumValue.ToString();
                            row[(int)ValueColumns.Tani] = state.Unit;
                            StatsGrid.Rows.Add(row);
                            SetGridProperty(StatsGrid.Rows.Count - 1);

                            //金額表示
                            row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_PRICE_LBL;
                            row[(int)ValueColumns.Value] = stats.CostValue.ToString("N" + Common.Constants.ROUND_KETA_PRICE.ToString());
                            row[(int)ValueColumns.Tani] = Properties.Settings.Default.PriceTanni.ToString();
                            StatsGrid.Rows.Add(row);
                            SetGridProperty(StatsGrid.Rows.Count - 1);


                            //CO2換算表示
                            row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_CO2_LBL;
                            row[(int)ValueColumns.Value] = stats.Co2Value.ToString();
                            row[(int)ValueColumns.Tani] = Properties.Resources.IDS_CO2;
                            StatsGrid.Rows.Add(row);
                            SetGridProperty(StatsGrid.Rows.Count - 1);
                        }

                        //エネルギー以外の集計データの場合は合計値も表示
                        if (state.IsSummary && !state.IsEnergy)
                        {
                            //合計値表示
                            row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_TOTAL_LBL;
                            row[(int)ValueColumns.Value] = stats.SumValue.ToString();
                            row[(int)ValueColumns.Tani] = state.Unit;
                            StatsGrid.Rows.Add(row);
                            SetGridProperty(StatsGrid.Rows.Count - 1);
                        }
                        row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_AVG_LBL;
                        row[(int)ValueColumns.Value] = stats.AvgValue.ToString();
                        row[(int)ValueColumns.Tani] = state.Unit;
                        StatsGrid.Rows.Add(row);
                        SetGridProperty(StatsGrid.Rows.Count - 1);

                        row[(int)ValueColumns.Label] = Properties.Resources.IDS_FRM_MAIN_VALUE_MAX_LBL;
                        row[(int)ValueColumns.Value] = stats.MaxValue.ToString();
                        row[(int)ValueColumns.Tani] = state.Unit;
                        StatsGrid.Rows.Add(row);
                        SetGridProperty(StatsGrid.Rows.Count - 1);

                        StatsGrid.Rows.Add("",
                            Properties.Resources.IDS_FRM_MAIN_VALUE_MIN_LBL,
                            stats.MinValue.ToString(),
                            state.Unit);
                        SetGridProperty(StatsGrid.Rows.Count - 1);
                    }
                }
            }
            if (count <= 0)
            {
                this.SetGridInitValue();
            }

            try
            {
                this.StatsGrid.FirstDisplayedScrollingRowIndex = firstDisplayedIndex;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        ///  料金単位が切り替えられた際の表示の更新
        /// </summary>
        public void UpdatePriceLabel()
        {
            for (int i = 0; i < StatsGrid.Rows.Count; i++)
            {
                if (StatsGrid[(int)ValueColumns.Label, i].Value.ToString() == Properties.Resources.IDS_FRM_MAIN_VALUE_PRICE_LBL)
                {
                    StatsGrid[(int)ValueColumns.Tani, i].Value = Properties.Settings.Default.PriceTanni.ToString();
                }
            }
        }

        #endregion
        /// <summary>
        /// 列幅変更時（列ヘッダをドラッグした時）
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StatsGrid_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            StatsGrid.Invalidate();
        }

        /// <summary>
        /// スクロール時
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StatsGrid_Scroll(object sender, ScrollEventArgs e)
        {
            StatsGrid.Invalidate();
        }

        /// <summary>
        /// グリッドコントロールのペイント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StatsGridControl_Paint(object sender, PaintEventArgs e)
        {
            StatsGrid.Invalidate();
        }
    }
}
