/*
 * Draws one or more graph databases, each keyed by its path in the shared graphParam dictionary,
 * as bar and line series on the two groups of a C1Chart control. UpdateGraph loads a database and
 * restores or resets its GraphState. CreateX then builds the X positions for the selected range,
 * and CreateY looks up each channel's value at every X position into YData. UpdateGraphView clears
 * both chart groups and refills them from every entry, adding series, total bars and colors.
 * SetGraphGroup, SetXAxisText and SetYAxisText then style the groups and axes. A placeholder entry
 * keyed "init" exists only until the first real database is added. CreateX must run before CreateY
 * and UpdateGraphView, because their arrays are sized from XData.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using EnergyViewer.Properties;
using Util;

namespace EnergyViewer.Common {
    /// <summary>
    /// グラフ処理
    /// </summary>
    public class GraphUtil {
        /// <summary>
        /// ｾｰﾌﾞ時の合計ﾗｲﾝ名称
        /// </summary>
        public static readonly string TOTAL_LABEL = "total";
        /// <summary>
        /// 初期ｷｰ情報
        /// </summary>
        public static readonly string INIT_GRAPH = "init";
        /// <summary>
        /// 積算ｶﾗﾑ情報
        /// </summary>
        private static readonly string SUM_COL = "sum";
        /// <summary>
        /// 件数ｶﾗﾑ情報
        /// </summary>
        private static readonly string COUNT_COL = "count";
        /// <summary>
        /// 実線ﾃｰﾌﾞﾙ
        /// </summary>
        private static Color[] colortable = new Color[] { 
            //単一での使用時
            Color.FromArgb(255,255,200),//初期色
            Color.FromArgb(255,220,220),//初期色            
            Color.FromArgb(220,255,220),//初期色
            Color.FromArgb(220,220,255),//初期色
            Color.FromArgb(240,240,240),//初期色
            //複数での使用時
            Color.FromArgb(255,225,170),//初期色
            Color.FromArgb(255,190,190),//初期色
            Color.FromArgb(190,255,190),//初期色
            Color.FromArgb(190,190,255),//初期色
            Color.FromArgb(220,220,220),//初期色
            Color.FromArgb(255,190,140),//初期色
            Color.FromArgb(255,160,160),//初期色
            Color.FromArgb(160,255,160),//初期色
            Color.FromArgb(160,160,255),//初期色
            Color.FromArgb(200,200,200),//初期色
            Color.FromArgb(255,160,110),//初期色
            Color.FromArgb(255,130,130),//初期色
            Color.FromArgb(130,255,130),//初期色
            Color.FromArgb(130,130,255),//初期色
            Color.FromArgb(170,170,170) //初期色
        };

        /// <summary>
        /// 折れ線ﾃｰﾌﾞﾙ
        /// </summary>
        private static Color[][] plotcolortable = new Color[][] {
            new Color[]{
            Color.FromArgb(  0,  0,255),//単一での使用時
            Color.FromArgb(150,200,255),//単一での使用時
            Color.FromArgb(180,160,255),//単一での使用時            
            Color.FromArgb(  0,  0, 55),//単一での使用時
            Color.FromArgb(  0,155,255),//単一での使用時
            Color.FromArgb( 90, 90,190),//単一での使用時
            Color.FromArgb(150,  0,255),//単一での使用時
            Color.FromArgb(  0, 50, 90),//単一での使用時
            Color.FromArgb(  0,255,255),//単一での使用時
            Color.FromArgb( 55,  0,155)//単一での使用時
            },
            new Color[]{
            Color.FromArgb(  0,155,  0),//単一での使用時
            Color.FromArgb(200,255,100),//単一での使用時
            Color.FromArgb(  0,255,155),//単一での使用時
            Color.FromArgb( 0, 55,  0),//単一での使用時　
            Color.FromArgb( 0, 255, 0),//単一での使用時　
            Color.FromArgb( 200, 200, 155),//単一での使用時
            Color.FromArgb( 0, 155, 155),//単一での使用時
            Color.FromArgb(20,30, 0),//単一での使用時
            Color.FromArgb(90,120,60),//単一での使用時
            Color.FromArgb(120, 200, 130)//単一での使用時
            }
        };
        
        /// <summary>
        /// ﾁｬｰﾄｺﾝﾄﾛｰﾙ部
        /// </summary>
        private C1.Win.C1Chart.C1Chart chart;

        /// <summary>
        /// ﾁｬｰﾄｺﾝﾄﾛｰﾙ
        /// </summary>
        public C1.Win.C1Chart.C1Chart ChartCtl {
            get { return this.chart; }
        }
        /// <summary>
        /// ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ
        /// </summary>
        public GraphParamDic GraphParam {
            get { return this.graphParam; }
        }
        /// <summary>
        /// ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ
        /// </summary>
        private GraphParamDic graphParam = new GraphParamDic();
        

        /// <summary>
        /// ｸﾗｽの初期化
        /// </summary>
        public GraphUtil(C1.Win.C1Chart.C1Chart chartctl) {
            // SetProperty applies the fixed chart settings once, and it runs before
            // UpdateGraphView, which rewrites the per-group settings on every redraw.
            this.chart = chartctl;
            this.SetProperty();
            
            //ｸﾞﾗﾌの初期化のため、ｾｰﾌﾞのﾃﾞｰﾀを利用して、表示
            graphParam[INIT_GRAPH] = new GraphParam(INIT_GRAPH);
            graphParam[INIT_GRAPH].PlotColorTable = plotcolortable[0];
            // XData must exist before UpdateGraphView, which sizes YTotal from it.
            this.CreateX(graphParam[INIT_GRAPH]);
            // The result is not acted on, so construction completes whatever the first draw
            // reports.
            if (!this.UpdateGraphView()) {
            }
        }

        /// <summary>
        /// ｸﾞﾗﾌの更新
        /// </summary>
        /// <param name="dbPath">DBのﾊﾟｽ</param>
        /// <returns>ｸﾞﾗﾌの更新処理結果 ture:成功、false:失敗 </returns>
        public bool UpdateGraph(string dbPath) {
            //ｸﾞﾗﾌの更新
            return this.UpdateGraph(dbPath, null, false);
        }

        /// <summary>
        /// ｸﾞﾗﾌの更新
        /// </summary>
        /// <param name="dbPath">DBのﾊﾟｽ</param>
        /// <param name="InitializeSaveState">ｾｰﾌﾞｽﾃｰﾄを初期化するかのﾌﾗｸ</param>
        /// <returns>ｸﾞﾗﾌの更新処理結果 ture:成功、false:失敗 </returns>
        public bool UpdateGraph(string dbPath, bool InitializeSaveState) {
            //ｸﾞﾗﾌの更新
            return this.UpdateGraph(dbPath, null, InitializeSaveState);
        }

        /// <summary>
        /// ｸﾞﾗﾌの更新
        /// </summary>
        /// <param name="dbPath">DBのﾊﾟｽ</param>
        /// <param name="state">ｸﾞﾗﾌ状態</param>
        /// <param name="InitializeSaveState">ｸﾞﾗﾌ状態を初期化するかのﾌﾗｸ</param>
        /// <returns>ｸﾞﾗﾌの更新処理結果 ture:成功、false:失敗 </returns>
        public bool UpdateGraph(string dbPath, GraphState state, bool InitializeSaveState) {            
            //初期状態ｸﾞﾗﾌの場合は削除
            if (this.GraphParam.ContainsKey(INIT_GRAPH)) {
                // The placeholder is dropped the first time a real database is shown, so
                // Keys.Count below counts real entries only.
                this.GraphParam.Remove(INIT_GRAPH);
            }
            //ｸﾞﾗﾌﾊﾟﾗﾒｰﾀの生成
            GraphParam param = new GraphParam(dbPath);
            // Colors are picked by the number of entries present before this one is stored. The
            // first database gets colortable[0] and plotcolortable[0], and the second gets
            // colortable[1] and plotcolortable[1]. A third wraps to plotcolortable[0], since that
            // table has two entries. Updating the only existing path again counts itself, so it
            // gets colortable[1].
            param.TotalColor = colortable[graphParam.Keys.Count % colortable.Length];
            param.PlotColorTable = plotcolortable[graphParam.Keys.Count % plotcolortable.Length];
            // Storing under the same path replaces any earlier entry for that database, together
            // with its previous state and data.
            this.graphParam[dbPath] = param;
            string btime = this.graphParam[dbPath].GraphDB.GetPropertyStart();
            string etime = this.graphParam[dbPath].GraphDB.GetPropertyEnd();

            // The state comes from one of three sources: reset to the database's full period,
            // restored from the saved XML when no state is passed, or taken from the caller.
            if (InitializeSaveState) {                
                //ｸﾞﾗﾌの期間状態を初期化
                this.graphParam[dbPath].GraphState.SetState(btime,etime);
            } else if (state == null) {//ｾｰﾌﾞ状態を復元
                // The saved state is the string that SaveState stored through SavePropertyState.
                string SaveState = this.graphParam[dbPath].GraphDB.GetPropertyState();
                //ｸﾞﾗﾌの状態をｾｰﾌﾞﾃﾞｰﾀに合わせて変更
                bool isSuccess = true;
                // A saved state that SetState cannot apply raises a warning dialog and then falls
                // back to the full-period reset below, so a broken save never stops the load.
                try {
                    this.graphParam[dbPath].GraphState.SetState(SaveState);
                } catch(Exception) {
                    MessageBox.Show(EnergyViewer.Properties.Resources.IDS_MSG_WARNNING07,
                                Resources.IDS_MSG_TITLE_WARNING, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    isSuccess = false;
                }
                // An empty save and a failed restore are handled alike: both reset the state to
                // the period from btime to etime.
                if (string.IsNullOrEmpty(SaveState)||!isSuccess) {
                    //ｸﾞﾗﾌの期間状態を初期化
                    this.graphParam[dbPath].GraphState.SetState(btime,etime);
                } 
            } else {//別画面からの復帰時状態を復元
                // DateTime.MinValue marks a date that was never set, and it is replaced by the
                // database's start date.
                if (state.DateState == DateTime.MinValue) {//ｴﾗｰ時は初期値
                    state.DateState = DateTime.ParseExact(btime,Constants.GRAPH_DATE_FORMAT,null);
                }
                // The caller's state object itself is stored, not a copy, so later changes the
                // caller makes to it are seen by this entry.
                this.graphParam[dbPath].GraphState = state;
            }

            //ｸﾞﾗﾌﾃﾞｰﾀの取得
            this.graphParam[dbPath].GraphDB.GetGraphData(this.graphParam[dbPath].GraphState.DateState);
            //表示状態が有効でない場合は
            //初期データを状態に入れる
            bool isUpdateChannel = this.graphParam[dbPath].GraphState.IsUpdateChannel(this.graphParam[dbPath].GraphDB.DtChannel);
            // blankState is true when there are no axis states, or when both the left and right
            // entries have an empty DatatypeId, meaning no item is selected for either axis.
            bool blankState = !(this.graphParam[dbPath].GraphState.AxisStateList.Count != 0
                && (this.graphParam[dbPath].GraphState.AxisStateList[0].DatatypeId != ""
                || this.graphParam[dbPath].GraphState.AxisStateList[1].DatatypeId != ""));
            // The selection columns are rebuilt when the state holds no channel rows, when the
            // channel list changed, or when no axis item is chosen.
            if (this.graphParam[dbPath].GraphState.DtChannel.Rows.Count == 0
                || isUpdateChannel || blankState) {
                //選択状態がない場合は先頭の項目を選択する。
                //デフォルト状態
                if (isUpdateChannel || blankState) {
                    DataTable dt = this.graphParam[dbPath].GraphDB.DtDatatype;
                    GraphAxisState setaxis = new GraphAxisState();
                    // At least one datatype row must exist here, since Rows[0] is read
                    // unconditionally.
                    setaxis.SetDataFromDatatypeRow(dt.Rows[0]);                
                    // InitAxisState resets the list before entries 0 and 1 are overwritten, so any
                    // stale axis choices are dropped.
                    this.graphParam[dbPath].GraphState.InitAxisState();
                    this.graphParam[dbPath].GraphState.AxisStateList[0] = setaxis;
                    if (dt.Rows.Count > 1) {
                        GraphAxisState setaxis2 = new GraphAxisState();
                        setaxis2.SetDataFromDatatypeRow(dt.Rows[1]);
                        setaxis2.No = 1;
                        this.graphParam[dbPath].GraphState.AxisStateList[1] = setaxis2;
                    }
                    //右軸は表示中の他のｸﾞﾗﾌに合わせる
                    if (this.GraphParam.Keys.Count > 1) {
                        foreach (string key in this.GraphParam.Keys) {
                            if (key != dbPath) {
                                this.graphParam[dbPath].GraphState.AxisStateList[1] = 
                                        this.graphParam[key].GraphState.AxisStateList[1];
                                break;
                            }
                        }
                    }
                }

                //選択情報の作成
                this.graphParam[dbPath].GraphDB.DtChannel.Columns.Add("check");
                this.graphParam[dbPath].GraphDB.DtChannel.Columns.Add("color");                          

                // A row is checked when its data type resolves to an axis state with a non-empty
                // id, and that axis takes the row's summary_type. Rows left unchecked keep DBNull
                // in "check", and UpdateGraphView reads that as false.
                foreach (DataRow dr in this.graphParam[dbPath].GraphDB.DtChannel.Rows) {
                    string datatypeid = dr["data_type_id"].ToString();
                    GraphAxisState axis = this.graphParam[dbPath].GraphState.GetAxisState(datatypeid);
                    if (axis.DatatypeId != "") {
                        dr["check"] = true;
                        axis.SummaryType = dr["summary_type"].ToString();
                    }
                    // Every row's color marker is set to "n" whether or not it is checked.
                    dr["color"] = "n";
                }
                // From here on the state and the database refer to the same channel table.
                this.graphParam[dbPath].GraphState.DtChannel = this.graphParam[dbPath].GraphDB.DtChannel;
            }
            
            //ｸﾞﾗﾌ部に表示する情報の取得
            this.graphParam[dbPath].StartDataDate = DateTime.ParseExact(btime,Constants.GRAPH_DATE_FORMAT,null);
            this.graphParam[dbPath].EndDataDate = DateTime.ParseExact(etime,Constants.GRAPH_DATE_FORMAT,null);

            //横軸の作成 
            this.CreateX(this.graphParam[dbPath]);
            //縦軸の作成 
            this.CreateY(this.graphParam[dbPath]);

            //ｸﾞﾗﾌの表示
            if (!this.UpdateGraphView()) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// ｸﾞﾗﾌ状態の更新
        /// </summary>
        /// <param name="state">ｸﾞﾗﾌの状態情報</param>
        /// <returns>ｸﾞﾗﾌの更新処理結果 ture:成功、false:失敗 </returns>
        public bool UpdateGraph(GraphState state) {
            // For a database not yet shown, this delegates to the full load with the given state;
            // otherwise it compares the new state with the current one and redoes only the steps
            // that changed.
            string dbPath = state.DbPath;
            if (!this.GraphParam.ContainsKey(dbPath)) {
                return this.UpdateGraph(state.DbPath,state,false);
            }

            //更新種別のﾌﾗｸ
            bool isCreateX = false;
            bool isCreateY = false;
            bool isUpdateCh = false;

            //日付が変更された場合はﾃﾞｰﾀを再取得する
            if (state.DateState != this.graphParam[dbPath].GraphState.DateState) {
                isCreateX = true;
            }
            // A range change, or a switch between the 30- and 60-minute daily views while in the
            // Date range, rebuilds X and Y from the tables already loaded without fetching again.
            if ((state.RangeState != this.graphParam[dbPath].GraphState.RangeState)
                    || (state.RangeState == GraphState.Range.Date 
                        && state.DateRangeState != graphParam[dbPath].GraphState.DateRangeState)) {
                isCreateY = true;
            }
            // A changed channel table, or a different data type on either axis, rebuilds only Y.
            if (this.graphParam[dbPath].GraphState.IsUpdateChannel(state.DtChannel)) {
                isUpdateCh = true;
            }
            // Both new and old states are read at indices 0 and 1, so each must hold at least two
            // axis entries.
            if (state.AxisStateList[0].DatatypeId != this.graphParam[dbPath].GraphState.AxisStateList[0].DatatypeId 
                || state.AxisStateList[1].DatatypeId != this.graphParam[dbPath].GraphState.AxisStateList[1].DatatypeId) {
                isUpdateCh = true;
            }

                

            //ｸﾞﾗﾌ状態の更新
            this.graphParam[dbPath].GraphState = state;

            //ﾃﾞｰﾀの取得を行うか
            if (isCreateX) {
                // Data is refetched only for a date change, because each range reads its own table
                // from the same load.
                this.graphParam[dbPath].GraphDB.GetGraphData(this.graphParam[dbPath].GraphState.DateState);
            }

            //XY軸の作成を行うか
            if (isCreateX || isCreateY) {
                this.CreateX(this.graphParam[dbPath]);
            }
            // CreateY runs on any of the three changes, and it always follows CreateX when both
            // run.
            if (isCreateX || isCreateY || isUpdateCh) {
                this.CreateY(this.graphParam[dbPath]);
            }
            //ｸﾞﾗﾌの表示
            if (!this.UpdateGraphView()) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 縦軸のｷｰを作成する
        /// </summary>
        /// <param name="epcplaceid">EPC物件ID</param>
        /// <param name="placeid">物件ID</param>
        /// <param name="channeltype">階層ﾀｲﾌﾟ</param>
        /// <returns>縦軸のｷｰ</returns>
        public string CreateYKey(string epcplaceid, string placeid, string channeltype) {
            // The key joins the three identifiers with underscores, for example "E1", "-" and "2"
            // give "E1_-_2". CreateY also stores the sum and count arrays under this key plus
            // "sum" or "count".
            return (epcplaceid + "_" + placeid + "_" + channeltype);
        }

                
        /// <summary>
        /// ｸﾞﾗﾌ状態を保存する
        /// </summary>
        /// <param name="dbPath">DBのﾊﾟｽ</param>
        public void SaveState(string dbPath) {
            // The state is serialized to an XML string and stored through the database.
            // UpdateGraph reads it back via GetPropertyState when it is called without a state.
            string str = XMLUtil.SerializeToString(this.graphParam[dbPath].GraphState,true);
            this.graphParam[dbPath].GraphDB.SavePropertyState(str);
        }

        /// <summary>
        /// 表示するｻｰﾋﾞｽの変更
        /// </summary>
        /// <param name="dbPath">DBのﾊﾟｽ</param>
        public void GetChannelUpdate(string dbPath) {
            // This only reloads the channel table; nothing is redrawn until UpdateGraph runs
            // again.
            this.graphParam[dbPath].GraphDB.GetChannel();
        }

        /// <summary>
        /// 表示する項目の変更
        /// </summary>
        public void GetDataTypeUpdate(string dbPath) {
            // This only reloads the datatype table; UpdateGraph reads it later to pick default
            // axis items.
            this.graphParam[dbPath].GraphDB.GetDatatype();
        }
        /// <summary>
        /// The X labels follow the entry with the most X positions. For example, a minute view with
        /// 720 points beats an hour view with 60 points.
        /// </summary>
        public void SetXAxisText() {            
            //ﾗｲﾝが１つもﾁｪｯｸされていない場合は、任意の横軸で表示する。            
            GraphParam xparam = null;
            foreach (string dbPath in this.GraphParam.Keys) {
                GraphParam param = this.GraphParam[dbPath];
                if (xparam == null) {
                    xparam = param;
                    continue;
                }
                // The comparison is strictly greater, so on a tie the first entry in enumeration
                // order is kept.
                if (param.XData.Length > xparam.XData.Length) {
                    xparam = param;
                }
                
            }

            //横軸部の文字列の変更
            {
                // Value labels replace automatic annotation, so each X position gets an explicit,
                // possibly empty, label.
                C1.Win.C1Chart.Axis axis = this.chart.ChartArea.AxisX;
                axis.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels;
                axis.ValueLabels.Clear();
                int calcCount = 0;
                // With 720 points, every 60th position is labeled 5 times a counter, giving 0, 5
                // up to 55 at i = 660. With 600 points, every 50th is labeled XData/10, so i = 50
                // gives 5. Otherwise every 5th position shows its value. In the Hour range every
                // 5th position is labeled, and in the 30-minute daily view only whole hours are
                // labeled. All other ranges label every position.
                for (int i = 0; i < xparam.XData.Length; i++) {
                    if (xparam.GraphState.RangeState == GraphState.Range.Minute) {
                        //分(ms720,ms600対応)
                        switch (xparam.GraphDB.MSecType) {
                            case XDBGraphUtil.MSecTypes.ms720:
                                if (i % 60 > 0) {
                                    axis.ValueLabels.Add(xparam.XData[i],"");
                                } else {
                                    axis.ValueLabels.Add(xparam.XData[i],(5*calcCount++).ToString());
                                }
                                break;
                            case XDBGraphUtil.MSecTypes.ms600:
                                if (i % 50 > 0) {
                                    axis.ValueLabels.Add(xparam.XData[i],"");
                                } else {
                                    axis.ValueLabels.Add(xparam.XData[i],(xparam.XData[i] / 10).ToString());
                                }
                                break;
                            default:
                                if (i % 5 > 0) {
                                    axis.ValueLabels.Add(xparam.XData[i],"");
                                } else {
                                    axis.ValueLabels.Add(xparam.XData[i],xparam.XData[i].ToString());
                                }
                                break;
                        }
                    } else if (xparam.GraphState.RangeState == GraphState.Range.Hour && i % 5 > 0) {
                        //時
                        axis.ValueLabels.Add(xparam.XData[i],"");
                    } else if (xparam.GraphState.RangeState ==  GraphState.Range.Date
                                && xparam.GraphState.DateRangeState == GraphState.DateRange.Date30
                                && i % 2 > 0) {
                        //日
                        axis.ValueLabels.Add(xparam.XData[i],"");
                    } else {
                        axis.ValueLabels.Add(xparam.XData[i],xparam.XData[i].ToString());
                    }
                }
                // The axis title comes from the range, and it stays empty if the range matches
                // none of the five cases.
                string str = string.Empty;
                if (xparam.GraphState.RangeState == GraphState.Range.Minute) {
                    str = Resources.IDS_GRAPH_RANGE_MINUTELY_LBL;
                } else if (xparam.GraphState.RangeState == GraphState.Range.Hour) {
                    str = Resources.IDS_GRAPH_RANGE_HOURLY_LBL;
                } else if (xparam.GraphState.RangeState ==  GraphState.Range.Date) {
                    str = Resources.IDS_GRAPH_RANGE_DAILY_LBL;
                } else if (xparam.GraphState.RangeState ==  GraphState.Range.Month) {
                    str = Resources.IDS_GRAPH_RANGE_MONTHLY_LBL;
                } else if (xparam.GraphState.RangeState ==  GraphState.Range.Year) {
                    str = Resources.IDS_GRAPH_RANGE_YEARLY_LBL;
                }
                this.chart.ChartArea.AxisX.Text = str;
            }
        }
        /// <summary>
        /// Each Y axis takes its unit, log setting and value span from the top entry's axis state:
        /// entry 0 for AxisY and entry 1 for AxisY2.
        /// </summary>
        public void SetYAxisText() {

            //y軸部の単位、ｽｹｰﾙ変更
            GraphParam topParam = this.GraphParam.GetTopParam();                
            C1.Win.C1Chart.Axis axis = this.chart.ChartArea.AxisY;            
            GraphAxisState axisData = topParam.GraphState.AxisStateList[0];
            for (int i = 1; i <= 2; i++) {
                if (i == 2) {
                    axis = this.chart.ChartArea.AxisY2;
                }
                // The axis state follows the axis object (group 0 is drawn against AxisY, group 1
                // against AxisY2), also when SetGraphGroup has swapped their sides.
                axisData = topParam.GraphState.AxisStateList[i - 1];
                
                axis.Text = axisData.Unit;
                axis.IsLogarithmic = axisData.IsLog;
                // The sentinels start inverted, so when no value is found max stays at MinValue
                // and min at MaxValue, and the bounds below are skipped.
                double max = double.MinValue;
                double min = double.MaxValue;
                // A summary axis in any pattern except Comp is scaled by YTotal, the per-position
                // total of the checked summary channels. Any other axis is scaled by the min and
                // max of the stats that share its data type.
                if (axisData.IsSummary && topParam.GraphState.PatternState != GraphState.Pattern.Comp) {
                    foreach (double value in topParam.YTotal) {
                        max = (max < value) ? value : max;
                        min = (min > value) ? value : min;
                    }
                } else {
                    foreach (GraphStats graphStats in topParam.StatsData.Values) {
                        if (graphStats.DataTypeId == axisData.DatatypeId) {
                            max = (max < graphStats.MaxValue) ? graphStats.MaxValue : max;
                            min = (min > graphStats.MinValue) ? graphStats.MinValue : min;
                        }
                    }
                }
                // Log axes get bounds rounded outward to powers of ten, and only when at least one
                // value was found.
                if (axis.IsLogarithmic) {
                    if (max != double.MinValue) {
                        axis.SetMinMax(calcLogarithmic(min, false), calcLogarithmic(max, true));
                    }
                } else {
                    // On a linear axis, a negative minimum turns on AutoMin so that the axis can
                    // extend below the zero floor set in InitGraphGroup.
                    if (min != double.MinValue && min < 0) {
                        axis.AutoMin = true;
                    }
                }
            }

            // While only the placeholder is shown, an empty left-axis title is filled with the
            // configured unit.
            if (this.chart.ChartArea.AxisY.Text == "" && this.GraphParam.ContainsKey(INIT_GRAPH)) {
                this.chart.ChartArea.AxisY.Text = ConfigUtil.GraphUnit;
            }
        }
        /// <summary>
        /// 対数軸変更時の対数計算
        /// </summary>            
        /// <param name="target"></param> 
        /// <param name="isMax"></param> 
        /// <returns></returns>
        private double calcLogarithmic(double target, bool isMax) {
            // For example, a max of 350 gives log 2.54, which rounds up to 3, so the bound is
            // 1000; a min of 350 rounds down to 2, giving 100.
            double rec = Math.Log10(target);
            double round = 0;
            if (isMax) {
                round = Math.Ceiling(rec);
            } else {
                round = Math.Floor(rec);
            }
            double ret = Math.Pow(10,round);
            // An exact power of ten is pushed one decade further out, so a max of 100 becomes 1000
            // and a min of 100 becomes 10, and the value never sits on the axis edge.
            if (target == ret) {
                ret = isMax ? ret * 10 : ret / 10;
            }
            // A target of 0 gives a log of negative infinity, then Pow gives 0 and equality
            // divides it to 0 again; this line turns that into 1.
            ret = (ret == 0) ? 1 : ret;
            return ret;
        }
        /// <summary>
        /// ﾁｬｰﾄｺﾝﾄﾛｰﾙの設定を行う
        /// </summary>
        private void SetProperty() {            
            //文字列をなめらかにする。
            this.chart.UseAntiAliasedText = true;

            //ｸﾞﾗﾌｴﾘｱ部周り設定
            C1.Win.C1Chart.Area area = this.chart.ChartArea;
            // The plot area gets a solid border and a diagonal white-to-gainsboro gradient
            // background.
            area.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid;
            area.Style.BackColor = System.Drawing.Color.White;
            area.Style.BackColor2 = System.Drawing.Color.Gainsboro;
            area.Style.GradientStyle = C1.Win.C1Chart.GradientStyleEnum.DiagonalBackward;
            //3Dｴﾌｪｸﾄの設定
            for (int i = 1; i <= 2; i++) {
                C1.Win.C1Chart.VisualEffectsStyle style = this.chart.VisualEffects.Styles[i];
                style.Enabled = true;
                style.Scalable = true;
                style.ScaleEffect = 0.3f;
                this.SetVisualEffects(style,null);
            }

            //ｸﾞﾙｰﾌﾟごとの設定：線ｸﾞﾗﾌ(Line) or 棒ｸﾞﾗﾌ(Bar) 初期設定
            C1.Win.C1Chart.ChartGroup group = this.chart.ChartGroups[0];
            // Only group 0 is set here; InitGraphGroup sets the chart type of both groups on every
            // redraw.
            group.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar;
            
            //ｸﾞﾗﾌｴﾘｱｰ内の横軸部の設定
            C1.Win.C1Chart.Axis axix = this.chart.ChartArea.AxisX;
            // The X axis uses value labels with no ticks and no major grid, and SetXAxisText fills
            // in the labels.
            axix.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels;
            axix.Text = string.Empty;            
            axix.TickMajor = C1.Win.C1Chart.TickMarksEnum.None;
            axix.TickMinor = C1.Win.C1Chart.TickMarksEnum.None;
            axix.Thickness = 1;//線の太さ
            axix.GridMajor.Visible = false;
            axix.ForeColor = System.Drawing.Color.Black;
            axix.Font = new Font("MS Pゴシック", 10f, FontStyle.Regular);

            //ｸﾞﾗﾌｴﾘｱｰ内の縦軸部の設定
            C1.Win.C1Chart.Axis axiy = this.chart.ChartArea.AxisY;
            for (int i = 1; i <= 2;i++) {
                if (i == 2) {
                    axiy = this.chart.ChartArea.AxisY2;
                }
                axiy.AnnoFormat = C1.Win.C1Chart.FormatEnum.None;
                // Both Y axes start at zero. InitGraphGroup re-applies this on every redraw, and
                // SetYAxisText may turn on AutoMin for negative data.
                axiy.Min = 0;
                axiy.Text = string.Empty;            
                axiy.TickMajor = C1.Win.C1Chart.TickMarksEnum.None;
                axiy.TickMinor = C1.Win.C1Chart.TickMarksEnum.None;
                axiy.Thickness = 1;//線の太さ
                axiy.GridMajor.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid;
                axiy.GridMajor.Color = System.Drawing.Color.Black;
                axiy.ForeColor = System.Drawing.Color.Black;
                axiy.Font = new Font("MS Pゴシック", 10f, FontStyle.Regular);
            }
            //ﾁｬｰﾄの見た目の設定
            this.chart.ToolTip.Enabled = true;//ﾂｰﾙﾁｯﾌﾟ

        }

        /// <summary>
        /// 横軸の作成
        /// </summary>
        /// <param name="graphParam">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>
        private void CreateX(GraphParam graphParam) {
            //横軸のﾃﾞｰﾀの作成
            graphParam.XData = new double[]{};
            // In the Minute range, the number of points depends on the database's MSecType: 720,
            // 600, or 60 for any other type. The positions are 0 up to that count minus one.
            if (graphParam.GraphState.RangeState == GraphState.Range.Minute) {
                double max = 0;
                switch(graphParam.GraphDB.MSecType) {
                    case XDBGraphUtil.MSecTypes.ms720:
                        max = 720;
                        break;
                    case XDBGraphUtil.MSecTypes.ms600:
                        max = 600;
                        break;
                    default:
                        max = 60;
                        break;
                }
                //分(ms720対応)
                List<double> xdata = new List<double>();
                for (double i = 0;i < max;i++) {
                    xdata.Add(i);
                }
                graphParam.XData = xdata.ToArray();
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Hour) {
                //時
                graphParam.XData = new double[] {
                        0,1,2,3,4,5,6,7,8,9,
                        10,11,12,13,14,15,16,17,18,19,
                        20,21,22,23,24,25,26,27,28,29,
                        30,31,32,33,34,35,36,37,38,39,
                        40,41,42,43,44,45,46,47,48,49,
                        50,51,52,53,54,55,56,57,58,59
                };                
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Date) {
                //日
                if (graphParam.GraphState.DateRangeState == GraphState.DateRange.Date30) {//2時間
                    // The 30-minute daily view has 48 positions in half steps, from 0 to 23.5;
                    // CreateY maps each one to an hour plus a half indicator.
                    graphParam.XData = new double[] {
                                0,0.5,1,1.5,2,2.5,3,3.5,4,4.5,
                                5,5.5,6,6.5,7,7.5,8,8.5,9,9.5,
                                10,10.5,11,11.5,12,12.5,13,13.5,14,14.5,
                                15,15.5,16,16.5,17,17.5,18,18.5,19,19.5,
                                20,20.5,21,21.5,22,22.5,23,23.5
                        };                
                } else {//1時間
                    // The 60-minute daily view has 24 whole-hour positions, from 0 to 23.
                    graphParam.XData = new double[] {
                                0,1,2,3,4,5,6,7,8,9,
                                10,11,12,13,14,15,16,17,18,19,
                                20,21,22,23
                        };
                }
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Month) {
                //月
                List<double> xdata = new List<double>();
                //今月の日数を取得する
                DateTime dateTarget = graphParam.GraphState.DateState;
                // The month view runs from 1 to the number of days in the state's month, so
                // February 2024 gives 29 positions.
                int max = DateTime.DaysInMonth(dateTarget.Year, graphParam.GraphState.DateState.Month);
                for (int i = 1; i <= max;i++) {
                    xdata.Add(i);
                }
                // Any range that matches none of the branches leaves XData empty, so no points are
                // drawn for it.
                graphParam.XData = xdata.ToArray();
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Year) {
                //年
                graphParam.XData = new double[] { 1,2,3,4,5,6,7,8,9,10,11,12};
            }
        }
        /// <summary>
        /// 縦軸の作成
        /// </summary>
        /// <param name="graphParam">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>
        private void CreateY(GraphParam graphParam) {
            //縦軸のﾃﾞｰﾀの作成
            DataTable dt = new DataTable();
            // setupagekey names the time column matched per X position, and msecKey names the
            // sub-unit column, if the range has one.
            string setupagekey = string.Empty;
            string msecKey = string.Empty;

            //Minute,Hour,Date,Month,Year
            if (graphParam.GraphState.RangeState ==  GraphState.Range.Minute) {
                dt = graphParam.GraphDB.DtMinutely;
                setupagekey = "sec";
                // The 720-point minute view matches a different sub-second column than the
                // 600-point view.
                if (graphParam.GraphDB.MSecType == XDBGraphUtil.MSecTypes.ms720) {
                    msecKey = "msec2";
                } else {
                    msecKey = "msec";
                }
            } else if (graphParam.GraphState.RangeState == GraphState.Range.Hour) {
                dt = graphParam.GraphDB.DtHourly;
                setupagekey = "minute";
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Date) {
                if (graphParam.GraphState.DateRangeState == GraphState.DateRange.Date30) {
                    dt = graphParam.GraphDB.DtDaily30; 
                    msecKey = "time_type";
                } else {
                    dt = graphParam.GraphDB.DtDaily60;
                }
                setupagekey = "hour";
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Month) {
                dt = graphParam.GraphDB.DtMonthly;
                setupagekey = "date";
            } else if (graphParam.GraphState.RangeState ==  GraphState.Range.Year) {
                dt = graphParam.GraphDB.DtYearly;
                setupagekey = "month";
            }
            // The error count and YData are reset before the refill, so they describe only this
            // build.
            graphParam.DataCounter = dt.Rows.Count;
            graphParam.ErrCounter = 0;
            graphParam.YData.Clear();
            
            //ﾗｲﾝごとの表示のための情報
            foreach (DataRow dr in graphParam.GraphDB.DtChannel.Rows) {

                // Every channel row produces three arrays sized to XData, even when it is not
                // checked.
                string epcplaceid = dr["epc_place_id"].ToString();
                string placeid = dr["place_id"].ToString();
                string channeltype = dr["channel_type"].ToString();
                // The exchange rate is read without rounding and later multiplied into each value
                // before rounding to the axis's decimal places.
                double rate = this.CalculateValue(dr["exchange_rate"]);
                string col = dr["channel_column"].ToString();
                GraphAxisState axisState = graphParam.GraphState.GetAxisState(dr["data_type_id"].ToString());
                double[] ydata = new double[graphParam.XData.Length];
                double[] ydatasum = new double[graphParam.XData.Length];
                double[] ydatacount = new double[graphParam.XData.Length];
                for (int i = 0;i < ydata.Length;i++) {
                    // The filter matches the channel's three identifiers plus a time column, with
                    // every value quoted as a string for DataTable.Select.
                    string selectStr = "epc_place_id = '{0}' and place_id = '{1}' and channel_type = '{2}' and {3} = '{4}'";
                    double setupTime = graphParam.XData[i];
                    double setupMsec = 0;
                    //日毎(２時間単位)のﾃﾞｰﾀ取り扱いのためのcheck
                    if (graphParam.GraphState.RangeState ==  GraphState.Range.Date && graphParam.GraphState.DateRangeState == GraphState.DateRange.Date30) {
                        setupTime = Math.Floor(setupTime);
                    }
                    //分毎での、SQLiteﾊﾟﾗﾒｰﾀ取得補正
                    if (graphParam.GraphState.RangeState ==  GraphState.Range.Minute) {
                        if (graphParam.GraphDB.MSecType == XDBGraphUtil.MSecTypes.ms720) {
                            int[] array = graphParam.GraphDB.MSec2Table;
                            // For 720 points, index i maps to second i / 12 rounded down, with the
                            // sub-second value taken from MSec2Table at i % 12. For example, i =
                            // 25 gives second 2 and table entry 1.
                            setupMsec = array[(int)setupTime % 12];
                            setupTime = Math.Floor(setupTime / 12);
                        } else if (graphParam.GraphDB.MSecType == XDBGraphUtil.MSecTypes.ms600) {
                            // For 600 points, i = 37 gives second 3 and sub-second 700.
                            setupMsec = (int)(setupTime % 10) * 100;
                            setupTime = Math.Floor(setupTime / 10);
                        }
                    }
                    // The time is formatted with two digits, so 3 becomes '03', and the column
                    // must store values in that form to match.
                    selectStr = string.Format(selectStr,epcplaceid,placeid,channeltype,setupagekey,setupTime.ToString("00"));
                    //日毎(２時間単位)のﾃﾞｰﾀの分割のため条件追加
                    if (graphParam.GraphState.RangeState ==  GraphState.Range.Date && graphParam.GraphState.DateRangeState == GraphState.DateRange.Date30) {//分割してる
                        // Even indices select time_type 1 and odd indices select 2. For example, i
                        // = 7 (x = 3.5) matches hour '03' with time_type '2'.
                        selectStr += string.Format(" and {0} = '{1}'",msecKey,((int)i % 2) + 1);
                    }
                    //分
                    if (graphParam.GraphState.RangeState ==  GraphState.Range.Minute && graphParam.GraphDB.MSecType != XDBGraphUtil.MSecTypes.ms60) {//分割してる
                        // The ms60 type (whole seconds) adds no sub-second filter, so the query matches on the
                        // second alone.
                        selectStr += string.Format(" and {0} = '{1}'",msecKey,setupMsec.ToString("000"));
                    }
                                        
                    // The lookup runs once per channel per X position, on the table chosen for the
                    // current range.
                    DataRow[] drArray = dt.Select(selectStr);
                    double value = 0;
                    double datasum = 0;
                    double datacount = 0;
                    // A position with no matching row gets HOLE_VALUE. The chart groups treat it
                    // as a gap, and UpdateGraphView leaves it out of totals and non-summary stats.
                    if (drArray.Length == 0) {
                        value = Constants.HOLE_VALUE;
                    } else {
                        // For a summary axis the matched rows' values are added together;
                        // otherwise the last matched row's value wins. Sum and count are always
                        // accumulated over all matched rows.
                        foreach (DataRow setupdr in drArray) {
                            //int型は単位変換できないため、右辺で計算
                            double rateval = this.CalculateValue(setupdr[col],rate,axisState.DecimalPoint);
                            double sum = this.CalculateValue(setupdr[SUM_COL],rate,axisState.DecimalPoint);
                            double count = this.CalculateValue(setupdr[COUNT_COL]);
                            if (axisState.IsSummary) {
                                value = value + rateval;//指示数
                            } else {
                                value = rateval;//指示数
                            }
                            datasum = datasum + sum;
                            datacount = datacount + count;
                        }
                        //数値の加工を行ったﾃﾞｰﾀがあるデータは異常値とみなし、0で埋める 
                        if (value > int.MaxValue) {
                            value = 0;
                            graphParam.ErrCounter++;
                            datasum = 0;
                            datacount = 0;
                        }
                        //積算ではない項目で、合計の場合は値は無いものとして、0で埋める。
                        if (!axisState.IsSummary && col == Constants.SUMMARY_COL) {
                            value = 0;
                            datasum = 0;
                            datacount = 0;
                        }
                    }

                    // The value, sum and count arrays are filled in step, so index i refers to the
                    // same X position in all three.
                    ydata[i] = value;
                    ydatasum[i] = datasum;
                    ydatacount[i] = datacount;
                }
                // The three identifiers must be unique across channel rows, because Dictionary.Add
                // throws on a repeated key.
                string keyydata = this.CreateYKey(epcplaceid, placeid, channeltype);
                graphParam.YData.Add(keyydata,ydata);
                graphParam.YData.Add(keyydata + SUM_COL,ydatasum);
                graphParam.YData.Add(keyydata + COUNT_COL,ydatacount);
            }

            //異常ﾃﾞｰﾀが含まれる場合は、グラフの見栄えを良くするため、ｽﾙｰ
            {
                // A single error anywhere replaces every array, values, sums and counts alike,
                // with one shared all-zero array, so the whole entry draws flat at zero.
                if (graphParam.ErrCounter > 0) {
                    double[] ydata = new double[graphParam.XData.Length];
                    Dictionary<string, double[]> YData = new Dictionary<string, double[]>();
                    foreach (string key in graphParam.YData.Keys) {
                        YData.Add(key, ydata);
                    }
                    graphParam.YData = YData;
                }
            }
            
        }
        

        /// <summary>
        /// 値を計算する(float)
        /// </summary>            
        /// <param name="value"></param> 
        /// <param name="rate"></param> 
        /// <param name="decimalPoint"></param> 
        /// <returns></returns>
        private double CalculateValue(object value, double rate, int decimalPoint) {
            // Float and double cells are unboxed directly, and anything else is parsed from its
            // string form. A DBNull cell becomes an empty string, which double.Parse rejects.
            if (value.GetType() == typeof(float)) {
                // Rounding is away from zero, so a value of 5 with rate 0.5 and 0 decimals gives
                // 2.5, which rounds to 3 rather than the banker's 2.
                return Math.Round((float)value * rate, decimalPoint, MidpointRounding.AwayFromZero);
            } else if (value.GetType() == typeof(double)) {
                return Math.Round((double)value * rate, decimalPoint, MidpointRounding.AwayFromZero);
            } else {
                return Math.Round(double.Parse(value.ToString()) * rate, decimalPoint, MidpointRounding.AwayFromZero);
            }
        }
        /// <summary>
        /// 値を計算する(float)
        /// </summary>            
        /// <param name="value"></param> 
        /// <returns></returns>
        private double CalculateValue(object value) {
            // This is the same conversion without rate or rounding; it is used for exchange rates
            // and row counts.
            if (value.GetType() == typeof(float)) {
                return (float)value;
            } else if (value.GetType() == typeof(double)) {
                return (double)value;
            } else {
                return double.Parse(value.ToString());
            }
        }

        /// <summary>
        /// ｸﾞﾗﾌの表示処理
        /// </summary>
        /// <returns>更新処理結果の結果 ture:成功、false:失敗</returns>
        private bool UpdateGraphView() {                       
            //全ﾃﾞｰﾀ対象のため、何度も呼ばれる処理は、初めに呼ぶ
            GraphParam topParam = this.GraphParam.GetTopParam();
            // InitGraphGroup clears both groups' series once, using the top entry's axis states,
            // so the loop below re-adds the series of every entry.
            this.InitGraphGroup(topParam);

            foreach (string dbPath in this.GraphParam.Keys) {
                GraphParam param = this.GraphParam[dbPath];

                // The stats are cleared and rebuilt through GetStats on each redraw, so nothing
                // carries over from the previous drawing.
                param.StatsData.Clear();

                C1.Win.C1Chart.ChartGroup coutUnitgroup = null;
                //初期化されていない場合は、合計ﾗｲﾝを追加する
                if (param.GraphState.DbPath == INIT_GRAPH) {
                    // The placeholder always gets a total series in group 0.
                    coutUnitgroup = this.chart.ChartGroups[0];
                }

                bool useTotalFlag = false;

                // The two color counters run per entry and are advanced by reference in
                // SetLineColor: one for bar colors, one for line colors.
                int arrayIndex = 0;
                int arrayIndexSum = 0;
                // YTotal starts at zero at every position and collects the non-hole values of the
                // checked summary channels.
                param.YTotal = new double[param.XData.Length];
                foreach (DataRow dr in param.GraphState.DtChannel.Rows) {                    
                    // The check column is compared as text, so DBNull and "False" both count as
                    // unchecked.
                    bool check = (dr["check"].ToString().ToLower() == "true" ? true : false);
                    string epcplaceid = dr["epc_place_id"].ToString();
                    string placeid = dr["place_id"].ToString();
                    string channeltype = dr["channel_type"].ToString();
                    string summarytype = dr["summary_type"].ToString();//達成率対応
                    string datatypeid = dr["data_type_id"].ToString();
                    GraphAxisState axisState = param.GraphState.GetAxisState(datatypeid);
                    // The axis state's No picks group 0 for the left axis or group 1 for the right
                    // axis.
                    C1.Win.C1Chart.ChartGroup group = this.chart.ChartGroups[axisState.No];

                    // A summary item in the Sum pattern is drawn only through one total bar,
                    // placed in that item's group.
                    if (axisState.IsSummary && param.GraphState.PatternState == GraphState.Pattern.Sum) {
                        coutUnitgroup = group;
                    }

                    //各ﾃﾞｰﾀの取得
                    string keyydata = this.CreateYKey(epcplaceid, placeid, channeltype);
                    double[] aryydata = param.YData[keyydata];
                    double[] aryydatasum = param.YData[keyydata + SUM_COL];
                    double[] aryydatacount = param.YData[keyydata + COUNT_COL];

                    //詳細情報
                    C1.Win.C1Chart.ChartDataSeries ds = null;
                    // Summary items share one stats entry per data type, while other items get one
                    // stats entry per channel key.
                    string key = (axisState.IsSummary ? datatypeid : keyydata);
                    string label = string.Empty;
                    // A summary item uses the bare user label; other items append their place ids.
                    // For example, "Meter (E1)" when place_id is "-", or else "Meter (E1/P2)".
                    if (axisState.IsSummary) {
                        label = dr["channel_user_label"].ToString();
                    } else if (placeid == "-") {
                        label = string.Format("{0} ({1})",dr["channel_user_label"].ToString(),epcplaceid);
                    } else {
                        label = string.Format("{0} ({1}/{2})",dr["channel_user_label"].ToString(),epcplaceid,placeid);
                    }
                                        
                    GraphStats graphstats = param.GetStats(key,datatypeid);
                    // Only the first non-empty label seen for a stats entry is kept.
                    if (axisState.DatatypeId != "" && graphstats.Label == "" && label != "") {
                        graphstats.Label = label;
                    }
                    //ﾁｪｯｸされている場合は、グラフにﾃﾞｰﾀを追加
                    if (check && axisState.DatatypeId != "") {
                        graphstats.Check = check;
                        // check is true inside this branch, so the flag turns on at the first
                        // checked row and stays on.
                        useTotalFlag = check;
                        for (int i = 0;i < aryydata.Length;i++) {
                            // Summary stats take every position with its index, holes included,
                            // while YTotal skips holes. Non-summary stats skip holes and append
                            // the matching sum and count, so those lists stay aligned with the
                            // added values.
                            if (axisState.IsSummary) {
                                graphstats.AddData(aryydata[i],i);
                                if (aryydata[i] != Constants.HOLE_VALUE) {
                                    param.YTotal[i] += aryydata[i];                                
                                }
                            } else if(aryydata[i] != Constants.HOLE_VALUE) {
                                graphstats.AddData(aryydata[i]);
                                graphstats.SumList.Add(aryydatasum[i]);
                                graphstats.CountList.Add(aryydatacount[i]);                                
                            }
                        }
                        
                        //積算ではﾃﾞｰﾀははﾁｪｯｸ外す
                        if (axisState.IsSummary == false || param.GraphState.PatternState != GraphState.Pattern.Sum) {
                            // Summary items in the Sum pattern get no series of their own, so ds
                            // stays null for them.
                            ds = group.ChartData.SeriesList.AddNewSeries();
                            ds.X.CopyDataIn(param.XData);
                            ds.Y.CopyDataIn(aryydata);
                        }
                        
                    }
                    // Colors are assigned for every row, checked or not, so the counters advance
                    // past unchecked rows too. Each key's color stays fixed as other rows are
                    // toggled.
                    this.SetLineColor(ds,param,axisState,keyydata,summarytype,ref arrayIndex,ref arrayIndexSum);
                }
                //総数ﾁｪｯｸがあるか
                if (coutUnitgroup != null) {                    
                    // The total series takes its color from its position in that group's series
                    // list.
                    C1.Win.C1Chart.ChartDataSeries ds = coutUnitgroup.ChartData.SeriesList.AddNewSeries();
                    this.SetLineColor(ds,param,TOTAL_LABEL);
                    ds.X.CopyDataIn(param.XData);
                    // Without any checked row, the total series gets X values but no Y values.
                    if (useTotalFlag) {
                        ds.Y.CopyDataIn(param.YTotal);                    
                    }
                    
                } 
                
                //表示するﾃﾞｰﾀがない場合は、null挿入対応
                for (int i = 0;i < this.chart.ChartGroups.Count;i++) {
                    // A group that has a selected data type but received no series is given one
                    // series with X values only.
                    if (this.chart.ChartGroups[i].ChartData.SeriesList.Count == 0 && param.GraphState.AxisStateList[i].DatatypeId != "") {
                        C1.Win.C1Chart.ChartDataSeries ds = this.chart.ChartGroups[i].ChartData.SeriesList.AddNewSeries();
                        ds.X.CopyDataIn(param.XData);
                    }
                }

                //各ﾃﾞｰﾀの合計を算出
                this.CalcSum(param);                
            }


            //各グループ(左Y軸、右Y軸)単位での情報を設定する
            this.SetGraphGroup(topParam);
            //グラフのX軸、Y軸の単位を変更する
            this.SetXAxisText();
            this.SetYAxisText();

            return true;
        }

        /// <summary>
        /// 実線ﾃｰﾌﾞﾙから色情報を決定する
        /// </summary>
        /// <param name="ds">ﾕﾆｯﾄ情報</param>        
        /// <param name="param">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>        
        /// <param name="key">ｷｰ情報</param>    
        private void SetLineColor(C1.Win.C1Chart.ChartDataSeries ds, GraphParam param, string key) {
            // The series count includes the one just added, so the first total gets colortable[0].
            // From the twenty-first series on, the color is left unchanged.
            if (ds.Group.ChartData.SeriesList.Count <= colortable.Length) {
                ds.FillStyle.Color1 = colortable[ds.Group.ChartData.SeriesList.Count - 1];
            }
            // The color is recorded under the "total" key whether or not the table supplied it.
            param.YColor[key] = ds.FillStyle.Color1;
        }

        /// <summary>
        /// 折れ線ﾃｰﾌﾞﾙから色情報を決定する
        /// </summary>
        /// <param name="ds">ﾕﾆｯﾄ情報</param>        
        /// <param name="param">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>        
        /// <param name="axisState">ｸﾞﾗﾌ左右軸の状態</param>        
        /// <param name="key">ｷｰ情報</param>    
        /// <param name="summary_type">積算の場合の演算ﾀｲﾌﾟ</param>        
        /// <param name="index">実線部の設定ｲﾝﾃﾞｯｸｽ参照箇所</param>    
        /// <param name="plotindex">折れ線部の設定ｲﾝﾃﾞｯｸｽ参照箇所</param>    
        private void SetLineColor(C1.Win.C1Chart.ChartDataSeries ds, GraphParam param, GraphAxisState axisState, string key, string summary_type, ref int index, ref int plotindex) {
            Color color;
            // Summary and integral items take bar colors. In the Sum pattern every one of them
            // gets the entry's TotalColor; otherwise they cycle through colortable. Other items
            // cycle through the entry's own line table, so with ten colors the eleventh line
            // repeats the first.
            if (axisState.IsSummary || summary_type == Constants.SUMMARY_INTEGRAL) {
                if (param.GraphState.PatternState == GraphState.Pattern.Sum) {
                    color = param.TotalColor;
                } else {
                    color = colortable[index % colortable.Length];
                }
                index++;
            } else {
                color = param.PlotColorTable[plotindex % param.PlotColorTable.Length];
                plotindex++;
            }
            // ds is null for unchecked rows and for summary items in the Sum pattern; their color
            // is still recorded in YColor.
            if (ds != null) {
                ds.FillStyle.Color1 = color;
            }
            param.YColor[key] = color;
        }

        /// <summary>
        /// 軸ｽﾃｰﾄから各ｸﾞﾗﾌｸﾞﾙｰﾌﾟ部を設定する
        /// </summary>
        /// <param name="param">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>
        private void InitGraphGroup(GraphParam param) {
            // An empty axis list is filled first, because both entries 0 and 1 are read below.
            if (param.GraphState.AxisStateList.Count == 0) {
                //どちらかが表示されていない場合は、初期値をｾｯﾄして表示
                param.GraphState.InitAxisState();
            }

            //縦軸の共通設定
            this.chart.ChartArea.AxisY.Compass = C1.Win.C1Chart.CompassEnum.West;
            this.chart.ChartArea.AxisY.IsLogarithmic = false;
            this.chart.ChartArea.AxisY.Min = 0;
            this.chart.ChartArea.AxisY.AutoMax = true;
            this.chart.ChartArea.AxisY.AutoMin = false;
            this.chart.ChartArea.AxisY2.Compass = C1.Win.C1Chart.CompassEnum.East;
            this.chart.ChartArea.AxisY2.IsLogarithmic = false;
            this.chart.ChartArea.AxisY2.Min = 0;
            this.chart.ChartArea.AxisY2.AutoMax = true;
            this.chart.ChartArea.AxisY2.AutoMin = false;
            for (int nIdx = 0; nIdx <= 1; nIdx++) {
                C1.Win.C1Chart.ChartGroup group = this.chart.ChartGroups[nIdx];
                GraphAxisState axisState = param.GraphState.AxisStateList[nIdx];

                //各ｸﾞﾙｰﾌﾟ情報の初期化
                group.ChartData.SeriesList.Clear();
                group.ChartData.HighLight.Activation = C1.Win.C1Chart.HighlightActivationEnum.Always;//ﾏｳｽｵｰﾊﾞｰｽﾚｯﾄﾞ
                // Points equal to HOLE_VALUE are treated as holes and not drawn.
                group.ChartData.Hole = Constants.HOLE_VALUE;
                // The drawing order starts as the group index, and SetGraphGroup may move group 1
                // to 0.
                group.DrawingOrder = nIdx;
                //ｸﾞﾗﾌ種別(AxisX/Y合わせ)
                if (axisState.IsSummary) {
                    //積算の場合は、棒ｸﾞﾗﾌ
                    group.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar;
                    // Summary bars are stacked only in the Stack pattern; line groups are never
                    // stacked.
                    group.Stacked = param.GraphState.PatternState == GraphState.Pattern.Stack;
                } else {
                    //積算以外の場合は、線ｸﾞﾗﾌ                    
                    group.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot;
                    //ｸﾞﾙｰﾌﾟごとの重なり表示
                    group.Stacked = false;
                } 
            }
        }
        /// <summary>
        /// 軸ｽﾃｰﾄから各ｸﾞﾗﾌｸﾞﾙｰﾌﾟ部を設定する
        /// </summary>
        /// <param name="param">ｸﾞﾗﾌ描画を行うためのﾊﾟﾗﾒｰﾀ</param>
        private void SetGraphGroup(GraphParam param) {            
            // Both groups are styled from the given entry's axis states, which UpdateGraphView
            // takes from the top entry.
            for (int nIdx = 0; nIdx <= 1; nIdx++) {
                C1.Win.C1Chart.ChartGroup group = this.chart.ChartGroups[nIdx];
                GraphAxisState axisState = param.GraphState.AxisStateList[nIdx];

                //各ｸﾞﾙｰﾌﾟ情報の初期化
                foreach (C1.Win.C1Chart.ChartDataSeries ds in group.ChartData.SeriesList) {
                    ds.TooltipText = "{#YVAL}";
                    // Each non-summary series gets dot symbols in its own fill color and a line
                    // two units thick.
                    if (!axisState.IsSummary) {
                        //積み上げ表示
                        ds.Display = C1.Win.C1Chart.SeriesDisplayEnum.StackedStandard;

                        ds.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot;
                        ds.SymbolStyle.Size = 5;
                        ds.SymbolStyle.Color = ds.FillStyle.Color1;
                        ds.SymbolStyle.OutlineColor = ds.FillStyle.Color1;
                        ds.SymbolStyle.OutlineWidth = 0;
                        ds.LineStyle.Thickness = 2;
                    }
                }
                //ﾕﾆｯﾄ優先度制御(画面時分、画面アセット分,,)
                {
                    //３Dｴﾌｪｸﾄ                    
                    C1.Win.C1Chart.VisualEffectsStyle style = this.chart.VisualEffects.Styles[nIdx + 1];
                    // When the right group holds a non-summary line, it gets drawing order 0, the
                    // two Y axes swap sides, and it takes style nIdx instead of nIdx + 1.
                    if (!axisState.IsSummary && axisState.DatatypeId != "" && nIdx == 1) {
                        group.DrawingOrder = 0;
                        this.chart.ChartArea.AxisY.Compass = C1.Win.C1Chart.CompassEnum.East;
                        this.chart.ChartArea.AxisY2.Compass = C1.Win.C1Chart.CompassEnum.West;
                        style = this.chart.VisualEffects.Styles[nIdx];
                    }
                    // The style is set from this group's axis state, so a line group gets the flat
                    // line look and a bar group the bar look.
                    this.SetVisualEffects(style,axisState);
                }
            }
        }

        /// <summary>
        /// ｸﾞﾗﾌの各ﾗｲﾝから
        /// </summary>
        /// <param name="graphParam">ｸﾞﾗﾌの描画対象情報</param>
        private void CalcSum(GraphParam graphParam) {

            // Each stats entry is summarized with the axis state of its own data type.
            foreach (string key in graphParam.StatsData.Keys) {
                GraphStats graphstats = graphParam.StatsData[key];
                GraphAxisState axisState = graphParam.GraphState.GetAxisState(graphstats.DataTypeId);
                graphstats.Calc(axisState);                
            }            
        }

        /// <summary>
        /// 3Dｴﾌｪｸﾄを設定する
        /// </summary>
        /// <param name="style">3Dｴﾌｪｸﾄ情報</param>
        /// <param name="axisState">ｸﾞﾗﾌ左右軸の状態(nullで折れ線ｸﾞﾗﾌ以外の初期設定)</param>
        private void SetVisualEffects(C1.Win.C1Chart.VisualEffectsStyle style, GraphAxisState axisState) {
            // A missing axis state, a summary axis or an empty data type gets the bar look: front
            // lighting, angle 0 and a shadow. A line axis gets angle 90 with no gradient and no
            // shadow.
            if (axisState == null || axisState.IsSummary || axisState.DatatypeId == "") {
                style.Edge.Rounding = 0;
                style.Edge.Width = 0.15f;
                style.Angle = 0;
                style.Light.Gradient = C1.Win.C1Chart.LightGradientEnum.Front;
                style.Light.Focus = 0.2f;
                style.Light.Intensity = 0.9f;
                style.Shadow.Offset = 0.9f;
                style.Shadow.Transparency = 55;
            } else {
                style.Edge.Rounding = 0;
                style.Edge.Width = 0.15f;
                style.Angle = 90;
                style.Light.Gradient = C1.Win.C1Chart.LightGradientEnum.None;
                style.Light.Focus = 0.2f;
                style.Light.Intensity = 0.5f;
                style.Shadow.Offset = 0;
                style.Shadow.Transparency = 0;
            }
        }
    }
}
