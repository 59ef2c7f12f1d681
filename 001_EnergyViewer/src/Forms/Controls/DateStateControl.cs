/*
 * Provides a date-time picker row with year, month, day, hour and minute combo boxes and
 * previous/next step buttons, bounded by a start and end date. Callers set GraphState, StartDate,
 * EndDate and CurrentDate, then call UpdateControl. UpdateControl refills every combo list in
 * year-to-minute order, pulls the resulting selection back into currentDate, adjusts labels,
 * visibility and button states for the active range unit, sets tooltips and raises
 * CurrentDateChanged. The changeFlg field is shared by all event handlers. It is cleared while
 * UpdateControl runs, so the SelectedValueChanged events raised by its own list and text changes
 * do not start another update. User picks and button clicks change currentDate and then go through
 * the same UpdateControl path.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using EnergyViewer.Common;

namespace EnergyViewer.Forms.Controls
{
    public partial class DateStateControl : UserControl
    {
        /// <summary>
        /// Write-only. Its RangeState picks which combos are shown and how far the step buttons
        /// move, but the new value takes effect only at the next UpdateControl call.
        /// </summary>
        public GraphState GraphState
        {
            set
            {
                this.graphState = value;
            }
        }

        /// <summary>
        /// Write-only lower bound. It limits the first combo lists and decides whether the previous
        /// button stays enabled. It is applied only when UpdateControl next runs.
        /// </summary>
        public DateTime StartDate
        {
            set
            {
                this.startDate = value;
            }
        }

        /// <summary>
        /// Write-only upper bound, used by the list builders and the next button check at the next
        /// UpdateControl call.
        /// </summary>
        public DateTime EndDate
        {
            set
            {
                this.endDate = value;
            }
        }

        /// <summary>
        /// UpdateControl can change this value after it is set. SetCurrentDate writes the rebuilt
        /// combo selection back into it, which may move the date into the start-end range.
        /// </summary>
        public DateTime CurrentDate
        {
            get
            {
                return this.currentDate;
            }
            set
            {
                this.currentDate = value;
            }
        }

        /// <summary>
        /// While false, every combo and button handler does nothing. UpdateControl turns it off
        /// around its own programmatic combo changes, so those changes do not re-enter
        /// SetCurrentDate or UpdateControl.
        /// </summary>
        bool changeFlg = true;
        GraphState graphState = new GraphState();
        /// <summary>
        /// All three dates start at DateTime.MinValue. GetPrevDateTime returns that value unchanged
        /// rather than stepping below it.
        /// </summary>
        DateTime startDate = DateTime.MinValue;
        DateTime endDate = DateTime.MinValue;
        DateTime currentDate = DateTime.MinValue;

        public DateStateControl()
        {
            InitializeComponent();
        }

        public event EventHandler CurrentDateChanged;
        
        /// <summary>
        /// Called only from UpdateControl, after changeFlg has been restored, so handlers that read
        /// CurrentDate see the final adjusted value.
        /// </summary>
        protected virtual void OnCurrentDateChanged(EventArgs e)
        {
            if (CurrentDateChanged != null) {
                CurrentDateChanged(this, e);
            }
        }

        /// <summary>
        /// 年月日コントロールの更新を行う。
        /// </summary>
        public void UpdateControl()
        {
            // The order matters. The lists must be rebuilt before the view step counts items to
            // disable single-choice combos. The view step must set Enabled states before
            // SetToolTip reads them to blank the tips of disabled controls.
            this.changeFlg = false;
            UpdateDateTimeSettingData();    // 年月日設定用データを更新する。
            UpdateDateTimeSettingView();    // 年月日設定項を更新する。
            SetToolTip();                   // 開始日～終了日のツールチップを設定する。
            this.changeFlg = true;
            // Raised on every UpdateControl call, even when currentDate ends up unchanged.
            OnCurrentDateChanged(new EventArgs());
        }

        /// <summary>
        /// If UpdateControl has not run yet, the combos are still empty. The Items.Count checks in
        /// UpdateDateTimeSettingView then disable every combo until the first real update.
        /// </summary>
        private void DateStateControl_Load(object sender, EventArgs e)
        {
            // 年月日の初期化を行う。
            UpdateDateTimeSettingView();
            // DropDownList prevents free typing. The Text values that SetCurrentDate reads are
            // then limited to entries the Update*ComboSettingData methods added.
            this.YearCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.MonthCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.DayCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.HourCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.MinuteCombo.DropDownStyle = ComboBoxStyle.DropDownList;
        }

        /// <summary>
        ///  現在日付の前日付ボタンクリック
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CurrentPrevButton_Click(object sender, EventArgs e)
        {
            // Steps currentDate by one unit of the current range, such as a day in Date mode or a
            // month in Month mode. It then rebuilds everything, so the combos follow the new date.
            if (this.changeFlg) {
                this.currentDate = GetPrevDateTime();
                UpdateControl();
            }
        }

        /// <summary>
        /// 現在日付の翌日付ボタンクリック
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CurrentNextButton_Click(object sender, EventArgs e)
        {
            if (this.changeFlg) {
                this.currentDate = GetNextDateTime();
                UpdateControl();
            }
        }

        /// <summary>
        /// 年コンボボックスの選択データ変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void YearCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            // SetCurrentDate returns false when the combined combo values do not form a valid
            // date-time. In that case it has already reset the combos to currentDate, and no
            // update or event follows. The other four combo handlers follow the same pattern.
            if (this.changeFlg && SetCurrentDate()) {
                UpdateControl();
            }
        }

        /// <summary>
        /// 月コンボボックスの選択データ変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MonthCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            if (this.changeFlg && SetCurrentDate()) {
                UpdateControl();
            }
        }

        /// <summary>
        /// 日コンボボックスの選択データ変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DayCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            if (this.changeFlg && SetCurrentDate()) {
                UpdateControl();
            }
        }

        /// <summary>
        /// 時間コンボボックスの選択データ変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HourCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            if (this.changeFlg && SetCurrentDate()) {
                UpdateControl();
            }
        }

        /// <summary>
        /// 分コンボボックスの選択データ変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MinuteCombo_SelectedValueChanged(object sender, EventArgs e)
        {
            if (this.changeFlg && SetCurrentDate()) {
                UpdateControl();
            }
        }

        /// <summary>
        /// 画面の各コンボボックスに設定されている値から日時を取得する。
        /// </summary>
        /// <returns></returns>
        private bool SetCurrentDate()
        {
            // Builds a candidate date-time from the five combo texts. Any empty text falls back to
            // the matching part of currentDate. If the result parses, it becomes the new
            // currentDate. Hidden combos still hold values, because UpdateDateTimeSettingData
            // fills all five lists whatever the range.
            string year =  this.YearCombo.Text;
            // The month combo shows a display name. ConfigUtil.GetMonthValue turns that text into
            // the month part used in the date string.
            string month = ConfigUtil.GetMonthValue(this.MonthCombo.Text);
            string day =   this.DayCombo.Text;
            string hour =  this.HourCombo.Text;
            string minute =  this.MinuteCombo.Text;

            // Each fallback uses the plain ToString of the currentDate part, with no zero padding,
            // unlike the combo item texts.
            if (string.IsNullOrEmpty(year)) {
                year = this.currentDate.Year.ToString();
            }
            if (string.IsNullOrEmpty(month)) {
                month = this.currentDate.Month.ToString();
            }
            if (string.IsNullOrEmpty(day)) {
                day = this.currentDate.Day.ToString();
            }
            if (string.IsNullOrEmpty(hour)) {
                hour = this.currentDate.Hour.ToString();
            }
            if (string.IsNullOrEmpty(minute)) {
                minute = this.currentDate.Minute.ToString();
            }

            // For example, year 2023, month value 04, day 15, hour 09 and minute 30 give
            // "2023/04/15 09:30". This parses with the exact pattern below.
            string txtDate = year + "/" + month +"/"+ day + " "+ hour + ":" + minute;
            DateTime val;
            // A failed parse happens when, for example, the year is moved to 2023 while the month
            // is 02 and the day is 29. All five combos are then rewritten from currentDate, in the
            // same display formats the list builders use, and false tells the caller to skip the
            // update.
            if (! DateTime.TryParseExact(txtDate, "yyyy/MM/dd HH:mm", null, System.Globalization.DateTimeStyles.None, out val)) {
                this.YearCombo.Text = this.currentDate.Year.ToString();
                this.MonthCombo.Text = ConfigUtil.MonthList[this.currentDate.Month.ToString("00")];
                this.DayCombo.Text = this.currentDate.Day.ToString("00");
                this.HourCombo.Text = this.currentDate.Hour.ToString("00");
                this.MinuteCombo.Text = this.currentDate.Minute.ToString("00");
                return false;
            }

            // Only a successful parse replaces currentDate, so the field always holds the last
            // valid combination.
            this.currentDate = val;
            return true;
        }

        /// <summary>
        /// 年月日時設定コンボの設定を更新する。
        /// </summary>
        private void UpdateDateTimeSettingData()
        {
            // BeginUpdate stops each combo from redrawing while its items are cleared and
            // refilled. The matching EndUpdate calls come after SetCurrentDate, so the final
            // selection appears in one repaint.
            this.YearCombo.BeginUpdate();
            this.MonthCombo.BeginUpdate();
            this.DayCombo.BeginUpdate();
            this.HourCombo.BeginUpdate();
            this.MinuteCombo.BeginUpdate();
            // The order is required. Each later builder reads the Text of the combos filled before
            // it, through GetComboStartDate and GetComboEndDate, to decide its own first and last
            // entries.
            UpdateYearComboSettingData();
            UpdateMonthComboSettingData();
            UpdateDayComboSettingData();
            UpdateHourComboSettingData();
            UpdateMinuteComboSettingData();

            // Copies the selection chosen by the builders back into currentDate. This is where a
            // date outside the new lists is moved onto the first listed value.
            SetCurrentDate();
            this.YearCombo.EndUpdate();
            this.MonthCombo.EndUpdate();
            this.DayCombo.EndUpdate();
            this.HourCombo.EndUpdate();
            this.MinuteCombo.EndUpdate();
        }

        // 年コンボのデータを更新する。
        private void UpdateYearComboSettingData()
        {

            // Lists every calendar year from startDate's year to endDate's year inclusive. For
            // example, 2021-11-05 to 2023-02-10 gives 2021, 2022 and 2023.
            DateTime tmpStrartDate = this.startDate;
            DateTime tmpEndDate = this.endDate;

            DateTime tmpDate = tmpStrartDate;
            Boolean isSelected = false;

            this.YearCombo.Items.Clear();
            // The do-while always adds at least startDate's year, even when endDate is earlier or
            // both are still MinValue. This leaves a one-item list, which the view step then
            // disables.
            do {
                if (tmpDate.Year.Equals(this.currentDate.Year)) {
                    isSelected = true;
                }
                this.YearCombo.Items.Add(tmpDate.Year);
                tmpDate = tmpDate.AddYears(1);
            } while (tmpDate.Year <= tmpEndDate.Year);
            // Sorting compares the item texts. Four-digit years already come in ascending order,
            // so the order is kept.
            this.YearCombo.Sorted = true;

            // Keeps currentDate's year when it is in the list. Otherwise the first year is
            // selected, which pulls an out-of-range date up to the range's first year.
            if (isSelected) {
                this.YearCombo.Text = this.currentDate.Year.ToString();
            } else {
                this.YearCombo.SelectedIndex = 0;
            }
        }

        // 月コンボのデータを更新する。
        private void UpdateMonthComboSettingData()
        {
            // The bounds come back as "yyyy/MM" strings limited to the year chosen in YearCombo.
            // For start 2021/11 and end 2023/02, the lists are 11-12 for 2021, 01-12 for 2022 and
            // 01-02 for 2023.
            string comboStratDate =  GetComboStartDate(GraphState.Range.Month);
            string comboEndDate = GetComboEndDate(GraphState.Range.Month);

            DateTime tmpStrartDate = DateTime.ParseExact(comboStratDate, "yyyy/MM", null);
            DateTime tmpEndDate = DateTime.ParseExact(comboEndDate, "yyyy/MM",null);
            
            DateTime tmpDate = tmpStrartDate;

            Boolean isSelected = false;

            List<KeyValuePair<string, string>> monthlist = new List<KeyValuePair<string, string>>();
            // The data source is detached first because a ComboBox does not allow its Items to be
            // cleared while a DataSource is bound.
            this.MonthCombo.DataSource = null;
            this.MonthCombo.Items.Clear();

            // Each entry pairs a two-digit key, such as "03", with its display name from
            // ConfigUtil.MonthList. The loop stops once the month passes the end bound.
            do {
                if (tmpDate.Month.Equals(this.currentDate.Month)) {
                    isSelected = true;
                }
                string monthName = ConfigUtil.MonthList[tmpDate.Month.ToString("00")];
                 monthlist.Add(new KeyValuePair<string,string>(tmpDate.Month.ToString("00"), monthName));
                tmpDate = tmpDate.AddMonths(1);
            } while (tmpDate <= tmpEndDate);
            // Keys are zero-padded, so ordinal string order matches month order.
            monthlist.Sort(delegate(KeyValuePair<string, string> src, KeyValuePair<string, string> dst)
            {
                return src.Key.CompareTo(dst.Key);
            });

            // DisplayMember and ValueMember are set before binding, so the list shows names
            // straight away while the key stays available as the value.
            this.MonthCombo.DisplayMember = "Value";
            this.MonthCombo.ValueMember = "Key";

            this.MonthCombo.DataSource = monthlist;

            // Only the month number is compared, so the same month stays selected when the year
            // changes, as long as it is in the new list. Otherwise the first listed month is
            // taken.
            if (isSelected) {
                this.MonthCombo.Text = ConfigUtil.MonthList[this.currentDate.Month.ToString("00")];
            } else {
                this.MonthCombo.SelectedIndex = 0;
            }
        }

        // 日コンボのデータを更新する。
        private void UpdateDayComboSettingData()
        {
            // The bounds are "yyyy/MM/dd" strings for the selected year and month. They run from
            // the 1st to the month's last day, except that they are cut to startDate or endDate in
            // the range's first or last month.
            string comboStratDate = this.GetComboStartDate(GraphState.Range.Date);
            string comboEndDate = this.GetComboEndDate(GraphState.Range.Date);

            DateTime tmpStrartDate = DateTime.ParseExact(comboStratDate, "yyyy/MM/dd", null);
            DateTime tmpEndDate = DateTime.ParseExact(comboEndDate, "yyyy/MM/dd", null);
            DateTime tmpDate = tmpStrartDate;

            Boolean isSelected = false;

            this.DayCombo.Items.Clear();
            // Items are two-digit strings such as "05". SetCurrentDate and the bound helpers later
            // reuse them as they are.
            do {
                if (tmpDate.Day.Equals(this.currentDate.Day)) {
                    isSelected = true;
                }
                this.DayCombo.Items.Add(tmpDate.Day.ToString("00"));
                tmpDate = tmpDate.AddDays(1);
            } while (tmpDate <= tmpEndDate);
            this.DayCombo.Sorted = true;
            // When currentDate's day is not listed, the first day is picked. For example, with a
            // start of 2023/03/10 and March 2023 selected, the list runs 10 to 31, and a current
            // day of 5 becomes "10".
            if (isSelected) {
                this.DayCombo.Text = this.currentDate.Day.ToString("00");
            } else {
                this.DayCombo.SelectedIndex = 0;
            }
        }

        // 時間コンボのデータを更新する。
        private void UpdateHourComboSettingData()
        {
            // Lists hours 00-23 of the selected day, cut to startDate's or endDate's hour on the
            // first or last day of the range.
            string comboStratDate = this.GetComboStartDate(GraphState.Range.Hour);
            string comboEndDate = this.GetComboEndDate(GraphState.Range.Hour);

            DateTime tmpStrartDate = DateTime.ParseExact(comboStratDate, "yyyy/MM/dd HH", null);
            DateTime tmpEndDate = DateTime.ParseExact(comboEndDate, "yyyy/MM/dd HH", null);
            DateTime tmpDate = tmpStrartDate;
            
            Boolean isSelected = false;

            this.HourCombo.Items.Clear();
            do {
                if (tmpDate.Hour.Equals(this.currentDate.Hour)) {
                    isSelected = true;
                }
                this.HourCombo.Items.Add(tmpDate.Hour.ToString("00"));
                tmpDate = tmpDate.AddHours(1);
            } while (tmpDate <= tmpEndDate);
            this.HourCombo.Sorted = true;
            if (isSelected) {
                this.HourCombo.Text = this.currentDate.Hour.ToString("00");
            } else {
                this.HourCombo.SelectedIndex = 0;
            }
        }

        // 分コンボのデータを更新する。
        private void UpdateMinuteComboSettingData()
        {
            // Lists minutes 00-59 of the selected hour, cut to startDate's or endDate's minute
            // within the first or last hour of the range.
            string comboStratDate = GetComboStartDate(GraphState.Range.Minute);
            string comboEndDate = GetComboEndDate(GraphState.Range.Minute);

            DateTime tmpStrartDate = DateTime.ParseExact(comboStratDate, "yyyy/MM/dd HH:mm", null);
            DateTime tmpEndDate = DateTime.ParseExact(comboEndDate, "yyyy/MM/dd HH:mm", null);
            DateTime tmpDate = tmpStrartDate;

            Boolean isSelected = false;

            this.MinuteCombo.Items.Clear();
            do {
                if (tmpDate.Minute.Equals(this.currentDate.Minute)) {
                    isSelected = true;
                }
                this.MinuteCombo.Items.Add(tmpDate.Minute.ToString("00"));
                tmpDate = tmpDate.AddMinutes(1);
            } while (tmpDate <= tmpEndDate);
            this.MinuteCombo.Sorted = true;
            if (isSelected) {
                this.MinuteCombo.Text = this.currentDate.Minute.ToString("00");
            } else {
                this.MinuteCombo.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Returns the first entry for a combo list as a string in the pattern its caller parses.
        /// It compares startDate's parent-unit prefix in dataYear, endDate's prefix in dataMonth
        /// and the currently selected prefix in dataDate. dataStart is startDate at full precision.
        /// defaultDate is the first slot of the selected parent unit.
        /// </summary>
        private string GetComboStartDate(GraphState.Range rangeState)
        {
            string dataYear = string.Empty;
            string dataMonth = string.Empty;
            string dataDate = string.Empty;
            string dataStart = string.Empty;
            string defaultDate = string.Empty;

            switch (rangeState) {
            case GraphState.Range.Minute: {
                // For the minute list the parent unit is the hour. For example, dataYear
                // "2023/04/15 09" is compared with the selected "yyyy/MM/dd HH" in dataDate.
                dataYear = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour);
                dataMonth = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour);
                // Format specifiers such as 00 have no effect on string arguments. The padding
                // here therefore comes from the combo texts themselves, which for day and hour are
                // the two-digit strings added by the list builders.
                dataDate = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text), this.DayCombo.Text, this.HourCombo.Text);
                dataStart = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour, this.startDate.Minute);
                defaultDate = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text), this.DayCombo.Text, this.HourCombo.Text, "00");
                break;
            } 
            case GraphState.Range.Hour: {
                dataYear = string.Format("{0:0000}/{1:00}/{2:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day);
                dataMonth = string.Format("{0:0000}/{1:00}/{2:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day);
                dataDate = string.Format("{0:0000}/{1:00}/{2:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text), this.DayCombo.Text);
                dataStart = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour);
                defaultDate = string.Format("{0:0000}/{1:00}/{2:00} {3}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text), this.DayCombo.Text, "00");
                break;
            } 
            case GraphState.Range.Date: {
                dataYear = string.Format("{0:0000}/{1:00}", this.startDate.Year, this.startDate.Month);
                dataMonth = string.Format("{0:0000}/{1:00}", this.endDate.Year, this.endDate.Month);
                dataDate = string.Format("{0:0000}/{1:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text));
                dataStart = string.Format("{0:0000}/{1:00}/{2:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day);
                defaultDate = string.Format("{0:0000}/{1:00}/{2}", this.YearCombo.Text, ConfigUtil.GetMonthValue(MonthCombo.Text), "01");
                break;
            } 
            // For the month list the parent unit is the year. This returns startDate's "yyyy/MM"
            // or January of the selected year.
            case GraphState.Range.Month: {
                dataYear = this.startDate.Year.ToString();
                dataMonth = this.endDate.Year.ToString();
                dataDate = this.YearCombo.Text;
                dataStart = this.startDate.ToString("yyyy/MM");
                defaultDate = string.Format("{0:0000}/{1}", this.YearCombo.Text, "01");
                break;
            } 
            }

            // The range start applies when the selection is in startDate's parent unit. It also
            // applies when startDate and endDate share the same parent unit. In every other case
            // the list starts at the first slot.
            if (dataYear.CompareTo(dataDate) == 0) {
                return dataStart;
            } else if (dataYear.CompareTo(dataMonth) == 0) {
                return dataStart;
            }

            return defaultDate;
        }

        /// <summary>
        /// Mirrors GetComboStartDate for the last list entry. dataEnd holds endDate at the list's
        /// precision, and defaultDate holds the last slot of the selected parent unit: minute 59,
        /// hour 23, the month's last day, or month 12.
        /// </summary>
        private string GetComboEndDate(GraphState.Range rangeState)
        {
            string dataYear = string.Empty;
            string dataMonth = string.Empty;
            string dataDate = string.Empty;
            string dataEnd = string.Empty;
            string defaultDate = string.Empty;

            switch (rangeState) {
            case GraphState.Range.Minute: {
                dataYear = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour);
                dataMonth = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour);
                dataDate = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text), this.DayCombo.Text, this.HourCombo.Text);
                dataEnd = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour, this.endDate.Minute);
                defaultDate = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text), this.DayCombo.Text, this.HourCombo.Text, "59");
                break;
            } 
            case GraphState.Range.Hour: {
                dataYear = string.Format("{0:0000}/{1:00}/{2:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day);
                dataMonth = string.Format("{0:0000}/{1:00}/{2:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day);
                dataDate = string.Format("{0:0000}/{1:00}/{2:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text), this.DayCombo.Text);
                dataEnd = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour);
                defaultDate = string.Format("{0:0000}/{1:00}/{2:00} {3}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text), this.DayCombo.Text, "23");
                break;
            } 
            case GraphState.Range.Date: {
                dataYear = string.Format("{0:0000}/{1:00}", this.startDate.Year, this.startDate.Month);
                dataMonth = string.Format("{0:0000}/{1:00}", this.endDate.Year, this.endDate.Month);
                dataDate = string.Format("{0:0000}/{1:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text));
                dataEnd = string.Format("{0:0000}/{1:00}/{2:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day);
                // Finds the last day of the selected month by going to the 1st, adding one month
                // and stepping back one day. For example, 2024/02/01 becomes 2024/03/01, then
                // 2024/02/29, so the result is 29.
                DateTime tempTime = DateTime.ParseExact(this.YearCombo.Text + "/" + ConfigUtil.GetMonthValue(this.MonthCombo.Text) + "/01", "yyyy/MM/dd", null);
                defaultDate = string.Format("{0:0000}/{1:00}/{2:00}", this.YearCombo.Text, ConfigUtil.GetMonthValue(this.MonthCombo.Text), tempTime.AddMonths(1).AddDays(-1).Day);
                break;
            } 
            case GraphState.Range.Month: {
                dataYear = this.startDate.Year.ToString();
                dataMonth = this.endDate.Year.ToString();
                dataDate = this.YearCombo.Text;
                dataEnd = string.Format("{0:0000}/{1:00}", this.endDate.Year, this.endDate.Month);
                defaultDate = string.Format("{0:0000}/{1}", this.YearCombo.Text, "12");
                break;
            } 
            }

            // The range end applies when the selection is in endDate's parent unit, or when
            // startDate and endDate share it. Otherwise the list runs to the full parent unit.
            if (dataMonth.CompareTo(dataDate) == 0) {
                return dataEnd;
            } else if (dataYear.CompareTo(dataMonth) == 0) {
                return dataEnd;
            }

            return defaultDate;
        }

        /// <summary>
        /// 年月日の各コンボボックスの内容を更新する。
        /// </summary>
        private void UpdateDateTimeSettingView()
        {
            // The range unit sets which combos are visible and enabled. Everything coarser than or
            // equal to the unit is shown. For example, Date mode shows year, month and day and
            // hides hour and minute. The step-button captions come from resources that match the
            // unit.
            switch (graphState.RangeState) {
            case GraphState.Range.Minute:
                CurrentPrevButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_PREV_MINUTE_LBL;
                CurrentNextButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_NEXT_MINUTE_LBL;

                YearLabel.Text = Properties.Resources.IDS_DATERANGE_YEAR_LBL;
                MonthLabel.Text = Properties.Resources.IDS_DATERANGE_MONTH_LBL;
                DayLabel.Text = Properties.Resources.IDS_DATERANGE_DAY_LBL;
                HourLabel.Text = Properties.Resources.IDS_DATERANGE_HOUR_LBL;
                MinuteLabel.Text = Properties.Resources.IDS_DATERANGE_MINUTE_LBL;

                YearCombo.Enabled = true;     YearCombo.Visible = true;
                MonthCombo.Enabled = true;    MonthCombo.Visible = true;
                DayCombo.Enabled = true;      DayCombo.Visible = true;
                HourCombo.Enabled = true;     HourCombo.Visible = true;
                MinuteCombo.Enabled = true;   MinuteCombo.Visible = true;
                break;
            case GraphState.Range.Hour:
                CurrentPrevButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_PREV_TIME_LBL;
                CurrentNextButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_NEXT_TIME_LBL;
                YearLabel.Text = Properties.Resources.IDS_DATERANGE_YEAR_LBL;
                MonthLabel.Text = Properties.Resources.IDS_DATERANGE_MONTH_LBL;
                DayLabel.Text = Properties.Resources.IDS_DATERANGE_DAY_LBL;
                // Under an English culture the label after the finest visible combo is blanked.
                // This happens here for hour and below for month and year. Other cultures keep the
                // unit suffix.
                if (ConfigUtil.IsEnglishCulture) {
                    HourLabel.Text = String.Empty;
                } else {
                    HourLabel.Text = Properties.Resources.IDS_DATERANGE_HOUR_LBL;
                }
                MinuteLabel.Text = String.Empty;
                YearCombo.Enabled = true;     YearCombo.Visible = true;
                MonthCombo.Enabled = true;    MonthCombo.Visible = true;
                DayCombo.Enabled = true;      DayCombo.Visible = true;
                HourCombo.Enabled = true;     HourCombo.Visible = true;
                MinuteCombo.Enabled = false;  MinuteCombo.Visible = false;
                break;
            case GraphState.Range.Date:
                CurrentPrevButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_PREV_DAY_LBL;
                CurrentNextButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_NEXT_DAY_LBL;
                YearLabel.Text = Properties.Resources.IDS_DATERANGE_YEAR_LBL;
                MonthLabel.Text = Properties.Resources.IDS_DATERANGE_MONTH_LBL;
                DayLabel.Text = Properties.Resources.IDS_DATERANGE_DAY_LBL;
                HourLabel.Text = String.Empty;
                MinuteLabel.Text = String.Empty;
                YearCombo.Enabled = true;     YearCombo.Visible = true;
                MonthCombo.Enabled = true;    MonthCombo.Visible = true;
                DayCombo.Enabled = true;      DayCombo.Visible = true;
                HourCombo.Enabled = false;    HourCombo.Visible = false;
                MinuteCombo.Enabled = false;  MinuteCombo.Visible = false;
                break;
            case GraphState.Range.Month:
                CurrentPrevButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_PREV_MONTH_LBL;
                CurrentNextButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_NEXT_MONTH_LBL;
                YearLabel.Text = Properties.Resources.IDS_DATERANGE_YEAR_LBL;
                if (ConfigUtil.IsEnglishCulture) {
                    MonthLabel.Text = String.Empty;
                } else {
                    MonthLabel.Text = Properties.Resources.IDS_DATERANGE_MONTH_LBL;
                }
                DayLabel.Text = String.Empty;
                HourLabel.Text = String.Empty;
                MinuteLabel.Text = String.Empty;
                YearCombo.Enabled = true;     YearCombo.Visible = true;
                MonthCombo.Enabled = true;    MonthCombo.Visible = true;
                DayCombo.Enabled = false;     DayCombo.Visible = false;
                HourCombo.Enabled = false;    HourCombo.Visible = false;
                MinuteCombo.Enabled = false;  MinuteCombo.Visible = false;
                break;
            case GraphState.Range.Year:
                CurrentPrevButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_PREV_YEAR_LBL;
                CurrentNextButton.Text = Properties.Resources.IDS_FRM_MAIN_VALUE_NEXT_YEAR_LBL;
                if (ConfigUtil.IsEnglishCulture) {
                    YearLabel.Text = String.Empty;
                } else {
                    YearLabel.Text = Properties.Resources.IDS_DATERANGE_YEAR_LBL;
                }
                MonthLabel.Text = String.Empty;
                DayLabel.Text = String.Empty;
                HourLabel.Text = String.Empty;
                MinuteLabel.Text = String.Empty;
                YearCombo.Enabled = true;     YearCombo.Visible = true;
                MonthCombo.Enabled = false;   MonthCombo.Visible = false;
                DayCombo.Enabled = false;     DayCombo.Visible = false;
                HourCombo.Enabled = false;    HourCombo.Visible = false;
                MinuteCombo.Enabled = false;  MinuteCombo.Visible = false;
                break;
            }

            // A list with zero or one entry offers no choice, so the combo is disabled but stays
            // visible. This runs after the switch, so it can override an Enabled = true set above.
            if (YearCombo.Items.Count <= 1) {
                YearCombo.Enabled = false;
            }
            if (MonthCombo.Items.Count <= 1) {
                MonthCombo.Enabled = false;
            }
            if (DayCombo.Items.Count <= 1) {
                DayCombo.Enabled = false;
            }
            if (HourCombo.Items.Count <= 1) {
                HourCombo.Enabled = false;
            }
            if (MinuteCombo.Items.Count <= 1) {
                MinuteCombo.Enabled = false;
            }

            // The step buttons are checked against the bounds at the range's precision. The prev
            // and next candidates are formatted in the same way as startDate and endDate before
            // comparing.
            DateTime prevTime = GetPrevDateTime();
            DateTime nextTime = GetNextDateTime();

            string prevTimeString = string.Empty;
            string nextTimeString = string.Empty;
            string startTimeString = string.Empty;
            string endTimeString = string.Empty;
            switch (graphState.RangeState) {
            case GraphState.Range.Minute:
                prevTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", prevTime.Year, prevTime.Month, prevTime.Day, prevTime.Hour, prevTime.Minute);
                nextTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", nextTime.Year, nextTime.Month, nextTime.Day, nextTime.Hour, nextTime.Minute);
                startTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour, this.startDate.Minute);
                endTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour, this.endDate.Minute);
               break;
            case GraphState.Range.Hour:
                prevTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", prevTime.Year, prevTime.Month, prevTime.Day, prevTime.Hour);
                nextTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", nextTime.Year, nextTime.Month, nextTime.Day, nextTime.Hour);
                startTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day, this.startDate.Hour);
                endTimeString = string.Format("{0:0000}/{1:00}/{2:00} {3:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day, this.endDate.Hour);

                break;
            case GraphState.Range.Date:
                prevTimeString = string.Format("{0:0000}/{1:00}/{2:00}", prevTime.Year, prevTime.Month, prevTime.Day);
                nextTimeString = string.Format("{0:0000}/{1:00}/{2:00}", nextTime.Year, nextTime.Month, nextTime.Day);
                startTimeString = string.Format("{0:0000}/{1:00}/{2:00}", this.startDate.Year, this.startDate.Month, this.startDate.Day);
                endTimeString = string.Format("{0:0000}/{1:00}/{2:00}", this.endDate.Year, this.endDate.Month, this.endDate.Day);
                break;
            case GraphState.Range.Month:
                prevTimeString = string.Format("{0:0000}/{1:00}", prevTime.Year, prevTime.Month);
                nextTimeString = string.Format("{0:0000}/{1:00}", nextTime.Year, nextTime.Month);
                startTimeString = string.Format("{0:0000}/{1:00}", this.startDate.Year, this.startDate.Month);
                endTimeString = string.Format("{0:0000}/{1:00}", this.endDate.Year, this.endDate.Month);
                break;
            case GraphState.Range.Year:
                prevTimeString = prevTime.Year.ToString();
                nextTimeString = nextTime.Year.ToString();
                startTimeString = startDate.Year.ToString();
                endTimeString = this.endDate.Year.ToString();
                break;
            }

            // Every part except the year is zero-padded to a fixed width, so string order follows
            // time order. For example, in Date mode with endDate 2023/02/28 and currentDate
            // 2023/02/28, next is "2023/03/01", which is greater, so the next button is disabled.
            if (nextTimeString.CompareTo(endTimeString) <= 0) {
                this.CurrentNextButton.Enabled = true;
            } else {
                this.CurrentNextButton.Enabled = false;
            }
            if (prevTimeString.CompareTo(startTimeString) >= 0) {
                this.CurrentPrevButton.Enabled = true;
            } else {
                this.CurrentPrevButton.Enabled = false;
            }
        }

        /// <summary>
        /// 現在日付の前日付値
        /// </summary>
        /// <returns></returns>
        private DateTime GetPrevDateTime()
        {
            // Steps back one unit of the current range. Any other RangeState value returns
            // currentDate unchanged.
            DateTime prevDate = currentDate;

            // An unset or minimum date is returned as is, since subtracting from DateTime.MinValue
            // would throw.
            if (currentDate.Equals(DateTime.MinValue)) {
                return currentDate;
            }

            switch (graphState.RangeState) {
            case GraphState.Range.Minute:
                prevDate = currentDate.AddMinutes(-1);
                break;
            case GraphState.Range.Hour:
                prevDate = currentDate.AddHours(-1);
                break;
            case GraphState.Range.Date:
                prevDate = currentDate.AddDays(-1);
                break;
            case GraphState.Range.Month:
                // AddMonths clamps to the target month's length. For example, March 31 goes back
                // to February 28, or 29 in a leap year.
                prevDate = currentDate.AddMonths(-1);
                break;
            case GraphState.Range.Year:
                prevDate = currentDate.AddYears(-1);
                break;
            }

            return prevDate;
        }

        /// <summary>
        /// 現在日付の翌日付値
        /// </summary>
        /// <returns></returns>
        private DateTime GetNextDateTime()
        {
            // Steps forward one unit of the current range, mirroring GetPrevDateTime.
            DateTime nextDate = currentDate;

            // DateTime.MaxValue is returned unchanged, since adding to it would throw.
            if (currentDate.Equals(DateTime.MaxValue)) {
                return currentDate;
            }
            
            switch (graphState.RangeState) {
            case GraphState.Range.Minute:
                nextDate = currentDate.AddMinutes(1);
                break;
            case GraphState.Range.Hour:
                nextDate = currentDate.AddHours(1);
                break;
            case GraphState.Range.Date:
                nextDate = currentDate.AddDays(1);
                break;
            case GraphState.Range.Month:
                nextDate = currentDate.AddMonths(1);
                break;
            case GraphState.Range.Year:
                nextDate = currentDate.AddYears(1);
                break;
            }

            return nextDate;
        }

        /// <summary>
        /// ツールチップを設定する。
        /// </summary>
        private void SetToolTip()
        {
            // The same range text is shared by the control and all its children. It is built from
            // the IDS_DATE_RANGE resource pattern with startDate and endDate formatted by
            // ConfigUtil.
            string tooltip = string.Format(Properties.Resources.IDS_DATE_RANGE
                                            , ConfigUtil.GetFormatCultureDate(this.startDate, ConfigUtil.DateKind.Second, true)
                                            , ConfigUtil.GetFormatCultureDate(this.endDate, ConfigUtil.DateKind.Second, true));
            // The control's own background always gets the tip, while each child goes through the
            // overload below, which depends on its Enabled state.
            this.toolTip.SetToolTip(this, tooltip);
            SetToolTip(CurrentPrevButton, tooltip);
            SetToolTip(YearCombo, tooltip);
            SetToolTip(YearLabel, tooltip);
            SetToolTip(MonthCombo, tooltip);
            SetToolTip(MonthLabel, tooltip);
            SetToolTip(DayCombo, tooltip);
            SetToolTip(DayLabel, tooltip);
            SetToolTip(HourCombo, tooltip);
            SetToolTip(HourLabel, tooltip);
            SetToolTip(MinuteCombo, tooltip);
            SetToolTip(MinuteLabel, tooltip);
            SetToolTip(CurrentNextButton, tooltip);
        }

        /// <summary>
        /// ツールチップを設定する。
        /// 使用可能なとき開始日～終了日の値を設定する。
        /// 使用不可能なとき空文字列を設定する。
        /// </summary>
        /// <param name="c"></param>
        /// <param name="text"></param>
        private void SetToolTip(Control c, string text)
        {

            // A disabled control gets an empty tip. This relies on UpdateDateTimeSettingView
            // having already set Enabled during the same UpdateControl call.
            if (c.Enabled) {
                this.toolTip.SetToolTip(c, text);
            } else {
                this.toolTip.SetToolTip(c, "");
            }
        }

    }
}
