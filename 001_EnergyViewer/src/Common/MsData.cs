/*
 * Holds one channel's per-key readings, keyed by strings such as the "sec.msec" keys that
 * GetMinutelyData splits, in a SortedList, and derives summaries from them. Add stores each
 * reading, and it also keeps Max and Min up to date. Under the integral summary type, Add stores
 * the difference from the previous reading. Value picks Sum for integral channels and Ave for the
 * rest. Detail_Value writes the list out as JSON, and AddList reads the same shape back in.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace EnergyViewer.Common
{
    public class MsData
    {
        /// <summary>
        /// Integral channels report the total of their stored differences; every other summary type
        /// reports the rounded mean.
        /// </summary>
        public decimal Value
        {
            get
            {
                if (_summaryType == Constants.SUMMARY_INTEGRAL)
                {
                    return Sum;
                }
                else
                {
                    return Ave;
                }
            }
        }

        public string SummaryTypeID
        {
            get 
            {
                if (_summaryType == Constants.SUMMARY_INTEGRAL)
                {
                    return Constants.SUMMARY_TYPE_SUM;
                }
                else
                {
                    return Constants.SUMMARY_TYPE_AVG;
                }
            }
        }

        public string SummaryType
        {
            get { return _summaryType; }
        }

        /// <summary>
        /// Recomputes the total from the list on each read and overwrites _sum, so the field only
        /// holds the result of the latest read.
        /// </summary>
        public decimal Sum
        {
            get {
                _sum = 0;
                foreach (decimal _val in _msList.Values)
                {
                    _sum += _val;
                }
                return _sum; 
            }
        }

        public int Count
        {
            get { return _msList.Count; }
        }

        private decimal _sum;

        /// <summary>
        /// The mean is rounded to _decimalPoint places with midpoints away from zero. For example,
        /// a sum of 10 over 3 entries with 1 decimal place gives 3.3. At least one entry is needed,
        /// because Count is the divisor.
        /// </summary>
        public decimal Ave
        {
            get { return Math.Round((decimal)Sum / _msList.Count, _decimalPoint, MidpointRounding.AwayFromZero); }
        }

        /// <summary>
        /// These start at the int extremes so that the first Add replaces both of them; until then
        /// they hold those sentinel values.
        /// </summary>
        public decimal Max = int.MinValue;
        public decimal Min = int.MaxValue;
        public string Detail_Value
        {
            get { return Constants.JS_SERIALIZER.Serialize(_msList); }
        }

        private string _summaryType = string.Empty;
        private int _decimalPoint = 0;
        private SortedList<string, decimal> _msList = new SortedList<string, decimal>();

        public MsData(string summaryType, int decimalPoint)
        {
            _summaryType = summaryType;
            _decimalPoint = decimalPoint;
        }


        /// <summary>
        /// Adding a key that is already present replaces its reading. Max and Min are then rebuilt
        /// from the remaining entries before the new value is compared against them.
        /// </summary>
        public void Add(string ms, decimal value, decimal preValue)
        {
            decimal _valueCalc = 0;
            // Removing the old value first keeps a stale extreme from surviving a replacement, and
            // it avoids the exception that SortedList.Add throws on a duplicate key.
            if (_msList.ContainsKey(ms))
            {
                _msList.Remove(ms);
                Max = int.MinValue;
                Min = int.MaxValue;
                foreach (decimal _value in _msList.Values)
                {
                    if (Max < _value)
                    {
                        Max = _value;
                    }
                    if (Min > _value)
                    {
                        Min = _value;
                    }
                }
            }
            // Integral readings are cumulative. For example, value 120 with preValue 100 stores
            // 20. A drop, such as value 5 after 100, gives -95, so the raw value 5 is stored
            // instead.
            if (_summaryType == Constants.SUMMARY_INTEGRAL)
            {
                _valueCalc = (value - preValue);
                _valueCalc = (_valueCalc < 0) ? value : _valueCalc;
            }
            else
            {
                _valueCalc = value;
            }
            if (Max < _valueCalc)
            {
                Max = _valueCalc;
            }
            if (Min > _valueCalc)
            {
                Min = _valueCalc;
            }
            _msList.Add(ms, _valueCalc);

        }

        /// <summary>
        /// Null or empty input adds nothing. Each entry passes preValue 0, so in both modes the
        /// value is stored unchanged: value minus 0 is the value, and a negative value falls back
        /// to itself.
        /// </summary>
        public void AddList(string jsonStr)
        {
            if (string.IsNullOrEmpty(jsonStr)) return;

            SortedList<string, decimal> list = null;
            try
            {
                list = Constants.JS_SERIALIZER.Deserialize<SortedList<string, decimal>>(jsonStr);
            }
            catch (Exception ex)
            {
                Util.Logger.ForDebug.Write(Util.LogLevel.Error, typeof(MsData).Name, ex.Message);
                // The parse error is logged and then rethrown, so a malformed string leaves the
                // list unchanged.
                throw;
            }
            foreach (string _key in list.Keys)
            {
                this.Add(_key, list[_key], 0);
            }
        }
    }
}
