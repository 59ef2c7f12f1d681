/*
 * Holds the data behind each graph. GraphParamDic maps string keys to GraphParam objects. Each
 * GraphParam bundles a display state, a database helper, x values, per-channel y arrays and
 * colors, and per-channel GraphStats accumulators. Values enter a GraphStats through AddData,
 * which places them in slots by index and adds repeat hits together. Calc then reduces those slots
 * to sum, min, max and average, plus cost and CO2 for energy axes, using the rounding and mode
 * settings of a GraphAxisState. CopyFrom fills an instance, and Copy a new one, duplicating the
 * state and data tables while sharing the y arrays and stats objects with the source.
 */
using System;
using System.Collections.Generic;
using C1.Win.C1Chart;
using System.Drawing;

namespace EnergyViewer.Common
{
    /// <summary>
    /// グラフパラメータディクショナリ
    /// </summary>
    public class GraphParamDic
    {
        /// <summary>
        /// グラフパラメータディクショナリ
        /// </summary>
        private Dictionary<String, GraphParam> graphParam = new Dictionary<string, GraphParam>();

        /// <summary>
        /// グラフパラメータを取得・設定
        /// key の値で指定する。
        /// </summary>
        public GraphParam this[String key]
        {
            // Reading a key that is not present throws KeyNotFoundException, so callers that are
            // unsure should check ContainsKey first; the setter adds a new key or replaces an
            // existing one.
            get
            {
                return this.graphParam[key];
            }

            set
            {
                this.graphParam[key] = value;
            }
        }

        /// <summary>
        /// グラフパラメータディクショナリのキーコレクションを取得
        /// </summary>
        public Dictionary<String, GraphParam>.KeyCollection Keys
        {
            get
            {
                // Returns the live key collection, so adding or removing entries while enumerating
                // it throws InvalidOperationException.
                return this.graphParam.Keys;
            }
        }

        /// <summary>
        /// グラフパラメータディクショナリの値コレクションを取得
        /// </summary>
        public Dictionary<String, GraphParam>.ValueCollection Values
        {
            get
            {
                return this.graphParam.Values;
            }
        }

        /// <summary>
        /// 指定したキーを持つグラフパラメータが存在するかどうか
        /// </summary>
        /// <param name="key">指定したキー</param>
        /// <returns>bool値</returns>
        public bool ContainsKey(String key)
        {
            return this.graphParam.ContainsKey(key);
        }

        /// <summary>
        /// グラフパラメータを削除
        /// </summary>
        /// <param name="key">指定したキー</param>
        /// <returns>削除成功可否</returns>
        public bool Remove(String key)
        {
            return this.graphParam.Remove(key);
        }

        /// <summary>
        /// グラフパラメータを全て削除
        /// </summary>
        public void Clear()
        {
            this.graphParam.Clear();
        }

        /// <summary>
        /// 先頭のパラメータを取得
        /// </summary>
        /// <returns>GraphParam</returns>
        public GraphParam GetTopParam()
        {
            // Returns the value of whatever key the dictionary enumerates first; the loop never
            // gets past its first pass.
            foreach (String key in this.Keys)
            {
                return this[key];
            }
            // With no entries a fresh default GraphParam is returned; it is not added to the
            // dictionary, so changes made to it are not kept.
            return new GraphParam();
        }
    }

    /// <summary>
    /// グラフパラメータ
    /// </summary>
    public class GraphParam
    {
        /// <summary>
        /// Field initializers give every instance a default state and database helper, which the
        /// path constructor then replaces.
        /// </summary>
        private GraphState graphState = new GraphState();
        private XDBGraphUtil graphDB = new XDBGraphUtil();
        private Dictionary<String, Color> ycolor = new Dictionary<string, Color>();
        /// <summary>
        /// Both dates hold the construction time until a caller sets the x-axis range.
        /// </summary>
        private DateTime startDataDate = DateTime.Now;
        private DateTime endDataDate = DateTime.Now;
        /// <summary>
        /// The x values and the total start as zero-length arrays rather than null.
        /// </summary>
        private double[] xdata = new double[0];
        private Dictionary<String, double[]> ydata = new Dictionary<string, double[]>();
        private double[] ytotal = new double[0];
        private int errCounter = 0;
        private int dataCounter = 0;
        /// <summary>
        /// Filled lazily by GetStats, one GraphStats per channel key.
        /// </summary>
        private Dictionary<String, GraphStats> statsdata = new Dictionary<string, GraphStats>();
        /// <summary>
        /// An unset color stays at the default Color value (Color.Empty), and the color table stays
        /// null until assigned.
        /// </summary>
        private Color totalColor;
        private Color[] plotcolortable;

        /// <summary>
        /// グラフの状態を取得・設定
        /// </summary>
        public GraphState GraphState
        {
            get { return this.graphState; }
            set { this.graphState = value; }
        }

        /// <summary>
        /// グラフ用XDBを取得・設定
        /// </summary>
        public XDBGraphUtil GraphDB
        {
            get { return this.graphDB; }
            set { this.graphDB = value; }
        }

        /// <summary>
        /// チャンネルID別のラインの色を取得・設定
        /// </summary>
        public Dictionary<String, Color> YColor
        {
            get { return this.ycolor; }
            set { this.ycolor = value; }
        }

        /// <summary>
        /// x軸先頭の日付を取得・設定
        /// </summary>
        public DateTime StartDataDate
        {
            get { return this.startDataDate; }
            set { this.startDataDate = value; }
        }

        /// <summary>
        /// x軸終端の日付を取得・設定
        /// </summary>
        public DateTime EndDataDate
        {
            get { return this.endDataDate; }
            set { this.endDataDate = value; }
        }

        /// <summary>
        /// x軸の値を取得・設定
        /// </summary>
        public double[] XData
        {
            get { return this.xdata; }
            set { this.xdata = value; }
        }

        /// <summary>
        /// チャンネルID別のy軸の値を取得・設定
        /// </summary>
        public Dictionary<String, double[]> YData
        {
            get { return this.ydata; }
            set { this.ydata = value; }
        }

        /// <summary>
        /// y軸の合計値を取得・設定
        /// </summary>
        public double[] YTotal
        {
            get { return this.ytotal; }
            set { this.ytotal = value; }
        }

        /// <summary>
        /// 読み込みエラー件数を取得・設定
        /// </summary>
        public int ErrCounter
        {
            get { return this.errCounter; }
            set { this.errCounter = value; }
        }

        /// <summary>
        /// 読み込み件数を取得・設定
        /// </summary>
        public int DataCounter
        {
            get { return this.dataCounter; }
            set { this.dataCounter = value; }
        }

        /// <summary>
        /// チャンネルID別の統計情報を取得・設定
        /// </summary>
        public Dictionary<String, GraphStats> StatsData
        {
            get { return this.statsdata; }
            set { this.statsdata = value; }
        }

        /// <summary>
        /// y軸の合計値の色を取得・設定
        /// </summary>
        public Color TotalColor
        {
            get { return this.totalColor; }
            set { this.totalColor = value; }
        }

        /// <summary>
        /// プロットカラーのテーブルを取得・設定
        /// </summary>
        public Color[] PlotColorTable
        {
            get { return this.plotcolortable; }
            set { this.plotcolortable = value; }
        }


        /// <summary>
        /// コンストラクタ
        /// </summary>
        public GraphParam() {}

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="dbPath">DBのパス</param>
        public GraphParam(String dbPath)
        {
            // Replaces the default objects from the field initializers with ones bound to the
            // given database path.
            graphDB = new XDBGraphUtil(dbPath);
            graphState = new GraphState(dbPath);
        }

        /// <summary>
        /// 指定されたGraphParamの設定をこのインスタンスへコピー
        /// </summary>
        /// <param name="p">コピー元のGraphParam</param>
        public void CopyFrom(GraphParam p)
        {
            // GraphState.Copy yields an independent state, including its own channel table and
            // axis list.
            this.GraphState = p.GraphState.Copy();                              // グラフの状態

            // The database helper is rebuilt from the source state's path rather than shared, and
            // each cached DataTable below is duplicated with DataTable.Copy, which copies schema
            // and rows, so table edits in either instance stay separate.
            this.GraphDB = new XDBGraphUtil(p.GraphState.DbPath);               // グラフ用XDB

            this.GraphDB.DtChannel = p.GraphDB.DtChannel.Copy();                // チャンネルデータ表	
            this.GraphDB.DtTables = p.GraphDB.DtTables.Copy();                  // チャンネル別テーブル名データ表
            this.GraphDB.DtMinutely = p.GraphDB.DtMinutely.Copy();              // 分データ表
            this.GraphDB.DtDaily30 = p.GraphDB.DtDaily30.Copy();                // 日データ表
            this.GraphDB.DtDaily60 = p.GraphDB.DtDaily60.Copy();
            this.GraphDB.DtHourly = p.GraphDB.DtHourly.Copy();                  // 時間データ表
            this.GraphDB.DtMonthly = p.GraphDB.DtMonthly.Copy();                // 月データ表
            this.GraphDB.DtYearly = p.GraphDB.DtYearly.Copy();                  // 年データ表

            // The dictionary itself is new, so adding or removing keys on the copy leaves the
            // source untouched; Color values are structs and are copied.
            this.YColor = new Dictionary<string, Color>();                      // チャンネルID別のラインの色            
            foreach (String key in p.YColor.Keys)
            {
                this.YColor[key] = p.YColor[key];
            }
  
            this.StartDataDate = p.StartDataDate;                               // x軸先頭の日付
            this.EndDataDate = p.EndDataDate;                                   // x軸終端の日付
            // Arrays are reference types: XData, and below YTotal and PlotColorTable, refer to the
            // same arrays as the source, so writing into an element changes both instances.
            this.XData = p.XData;                                               // x軸の値

            // Only the dictionary is new; each double[] value is the source's array, so replacing
            // a key's array is independent but changing an element is seen by both.
            this.YData = new Dictionary<string, double[]>();                    // チャンネルID別のy軸の値
            foreach (String key in p.YData.Keys)
            {
                this.YData[key] = p.YData[key];
            }

            this.YTotal = p.YTotal;                                             // y軸の合計値
            this.ErrCounter = p.ErrCounter;                                     // 読み込みエラー件数
            this.DataCounter = p.DataCounter;                                   // 読み込み件数

            // Each GraphStats is the same object as in the source, so calling AddData or Calc
            // through the copy also alters the source's statistics.
            this.StatsData = new Dictionary<string, GraphStats>();              // チャンネルID別の統計情報
            foreach (String key in p.StatsData.Keys)
            {
                this.StatsData[key] = p.StatsData[key];
            }

            this.TotalColor = p.TotalColor;                                     // y軸の合計値の色
            this.PlotColorTable = p.PlotColorTable;
        }

        /// <summary>
        /// このインスタンスを複製
        /// </summary>
        public GraphParam Copy()
        {
            // Uses the parameterless constructor, whose default GraphState and GraphDB are
            // immediately replaced by CopyFrom.
            GraphParam gp = new GraphParam();
            gp.CopyFrom(this);
            return gp;
        }

        /// <summary>
        /// 指定したチャンネルの統計情報を取得
        /// </summary>
        /// <param name="key">チャンネルID</param>
        /// <param name="datatype">データ型</param>
        /// <returns>統計情報</returns>
        public GraphStats GetStats(String key, String datatype)
        {
            // Creates the entry on first request for a key; datatype is used only then, so a later
            // call with a different datatype still returns the object holding the first one.
            if (this.statsdata.ContainsKey(key) == false)
            {
                this.statsdata.Add(key, new GraphStats(datatype));
            }
            
            return this.statsdata[key];
        }
    }

    /// <summary>
    /// グラフパラメータ統計クラス
    /// </summary>
    public class GraphStats
    {
        /// <summary>
        /// DataList holds one slot per position filled by AddData. SumList and CountList are read
        /// only by the non-summary average in Calc, and nothing in this class fills them. Calc
        /// indexes CountList with SumList's positions, so CountList must be at least as long.
        /// </summary>
        private List<double> dataList = new List<double>();
        private List<double> sumList = new List<double>();
        private List<double> countList = new List<double>();
        private String data_type_id = "";
        private string label = "";
        /// <summary>
        /// These are results of Calc; they keep their previous values when Calc returns early on an
        /// empty DataList.
        /// </summary>
        private double sumvalue;
        private double costvalue;
        private double co2value;
        private double avgvalue;
        private double maxvalue;
        private double minvalue;
        private bool check;

        /// <summary>
        /// 値リストを取得・設定
        /// </summary>
        public List<double> DataList 
        { 
            get { return this.dataList; }
            set { this.dataList = value; }
        }

        /// <summary>
        /// 総和値リストを取得・設定
        /// </summary>
        public List<double> SumList
        {
            get { return this.sumList; }
            set { this.sumList = value; }
        }

        /// <summary>
        /// カウンタリストを取得・設定
        /// </summary>
        public List<double> CountList
        {
            get { return this.countList; }
            set { this.countList = value; }
        }

        /// <summary>
        /// データ型IDを取得・設定
        /// </summary>
        public String DataTypeId
        {
            get { return this.data_type_id; }
            set { this.data_type_id = value; }
        }

        /// <summary>
        /// ラベルを取得・設定
        /// </summary>
        public String Label
        {
            get { return this.label; }
            set { this.label = value; }
        }

        /// <summary>
        /// 合計値を取得・設定
        /// </summary>
        public double SumValue
        {
            get { return this.sumvalue; }
            set { this.sumvalue = value; }
        }

        /// <summary>
        /// コスト値を取得・設定
        /// </summary>
        public double CostValue
        {
            get { return this.costvalue; }
            set { this.costvalue = value; }
        }

        /// <summary>
        /// CO2値を取得・設定
        /// </summary>
        public double Co2Value
        {
            get { return this.co2value; }
            set { this.co2value = value; }
        }

        /// <summary>
        /// 平均値を取得・設定
        /// </summary>
        public double AvgValue
        {
            get { return this.avgvalue; }
            set { this.avgvalue = value; }
        }

        /// <summary>
        /// 最大値を取得・設定
        /// </summary>
        public double MaxValue
        {
            get { return this.maxvalue; }
            set { this.maxvalue = value; }
        }

        /// <summary>
        /// 最小値を取得・設定
        /// </summary>
        public double MinValue
        {
            get { return this.minvalue; }
            set { this.minvalue = value; }
        }

        /// <summary>
        /// チェック状態を取得・設定
        /// </summary>
        public bool Check
        {
            get { return this.check; }
            set { this.check = value; }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="datatype">データ型</param>
        public GraphStats(String datatype)
        {
            data_type_id = datatype;
        }

        /// <summary>
        /// データを累積加算
        /// </summary>
        /// <param name="value">データ</param>
        public void AddData(double value)
        {
            // Appends without the hole check, so a hole value passed here is stored, and Calc
            // later skips it.
            dataList.Add(value);
        }

        /// <summary>
        /// データを累積加算
        /// </summary>
        /// <param name="value">データ</param>
        /// <param name="index">格納位置</param>
        public void AddData(double value, int index)
        {
            // Pads with hole markers until index is a valid position; an empty list with index 2
            // becomes [hole, hole, hole] before the value is placed.
            while (dataList.Count < index + 1)
            {
                dataList.Add(Constants.HOLE_VALUE);
            }

            // A hole value as input changes nothing beyond the padding. A real value replaces a
            // hole on first arrival and is added on later ones: AddData(5, 2) then AddData(3, 2)
            // leaves slot 2 at 8.
            if (value != Constants.HOLE_VALUE)
            {
                if (dataList[index] == Constants.HOLE_VALUE)
                {
                    dataList[index] = value;
                }
                else
                {
                    dataList[index] = dataList[index] + value;   
                }
            }
        }

        /// <summary>
        /// データを集計
        /// </summary>
        /// <param name="axisState">座標設定</param>
        public void Calc(GraphAxisState axisState)
        {
            // On an empty list every result keeps its earlier value, including values from a
            // previous Calc.
            if (dataList.Count == 0) return;

            int count = 0;       // 平均値算出用カウンタ     
            minvalue = 0.0;
            maxvalue = 0.0;
            sumvalue = 0.0;

            // Holes are skipped for sum, min and max, and only non-hole slots raise count. If
            // every slot is a hole, min, max and sum end at 0 and count stays 0. Example: [2,
            // hole, 4] gives sum 6, min 2, max 4, count 2.
            for (int i = 0; i < dataList.Count; i++)
            {
                if (dataList[i] != Constants.HOLE_VALUE)
                {
                    // sumvalue is reset before the loop, so calling Calc again gives the same
                    // total.
                    sumvalue += dataList[i];
                    // 最大・最小
                    if (count == 0)
                    {
                        minvalue = dataList[i];
                        maxvalue = dataList[i];
                    }
                    else
                    {
                        if (minvalue > dataList[i]) minvalue = dataList[i];
                        if (maxvalue < dataList[i]) maxvalue = dataList[i];
                    }
                    count++;
                }
            }

            // 平均値
            if (axisState.IsSummary)
            {
                // For an integrating axis the average is the unrounded sum over count, rounded to
                // DecimalPoint digits with halves away from zero, so [2, hole, 4] gives 3. With
                // count 0, avgvalue is left as it was.
                if (count > 0)
                {
                    avgvalue = Math.Round((double)(sumvalue / count), axisState.DecimalPoint, MidpointRounding.AwayFromZero);
                }
            }
            else
            {
                // Otherwise the average is weighted from the SumList and CountList pairs: sums
                // [10, 20] with counts [2, 3] give 30 / 5 = 6. It is left unchanged when the
                // counts total 0.
                double wsum = 0;
                double wcount = 0;
                for (int i = 0; i < sumList.Count; i++)
                {
                    wsum += sumList[i];
                    wcount += countList[i];
                }
                if (wcount > 0)
                {
                    avgvalue = Math.Round((double)(wsum / wcount), axisState.DecimalPoint, MidpointRounding.AwayFromZero);
                }
            }

            // 表示対象がエネルギーもしくは所内差の場合
            if (axisState.IsEnergy)
            {
                // The sum is rounded only after the average has used the raw value, and cost and
                // CO2 are then computed from this rounded sum.
                sumvalue = Math.Round(sumvalue, axisState.DecimalPoint, MidpointRounding.AwayFromZero);
                // Cost is the sum times ConfigUtil.PriceRate, rounded to ROUND_KETA_PRICE digits;
                // a sum of 6 at a rate of 20 costs 120.
                costvalue = Math.Round((double)(sumvalue * ConfigUtil.PriceRate), Constants.ROUND_KETA_PRICE, MidpointRounding.AwayFromZero);
                // CO2 multiplies by ConfigUtil.Co2Rate and divides by 1000; for non-energy axes,
                // cost and CO2 keep their earlier values.
                co2value = Math.Round((double)(sumvalue * ConfigUtil.Co2Rate / 1000.0), Constants.ROUND_KETA_CO2, MidpointRounding.AwayFromZero);
            }
        }
    }
}
