/*
 * Resolves the current UI culture, lazily loads a month-name table from a resource string and
 * caches it, and builds date strings whose separators and trailing unit label depend on the
 * period, the culture and a slash flag. GetFormatCultureDate and GetMonthValue both go through
 * MonthList, so the first of them to run triggers the load. The rate and unit properties wrap
 * application settings, and every assignment saves them straight away.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using EnergyViewer.Properties;

namespace EnergyViewer.Common
{
  /// <summary>
  /// 環境設定内容取得クラス
  /// </summary>
  public static class ConfigUtil
  {
    /// <summary>
    /// 月中英名変換テーブル
    /// </summary>
    /// <remarks>
    /// 月（中国語名）
    /// </remarks>
    private static SortedList<string, string> monthList;


    /// <summary>
    /// システムロケール情報が英語環境かそうでないかを判定
    /// </summary>
    public static bool IsEnglishCulture
    {
      get
      {
        // Name is compared exactly, so a specific culture such as "en-US" yields false here; only
        // the neutral "en" culture counts as English.
        return (Thread.CurrentThread.CurrentUICulture.Name == "en");
      }
    }

    /// <summary>
    /// システムロケール情報が日本語環境かそうでないかを判定
    /// </summary>
    public static bool IsJapaneseCulture
    {
      get
      {
        return (Thread.CurrentThread.CurrentUICulture.Name == "ja");
      }
    }

    /// <summary>
    /// 月（英語名、日本語名）取得プロパティ
    /// </summary>
    public static SortedList<string, string> MonthList
    {
      get
      {
        // The table is loaded once on first access and cached; if deserialization throws, the
        // field stays null and the next access tries again.
        if (monthList == null)
        {
          try
          {
            //月（中国語名、英語名）取得
            monthList = Constants.JS_SERIALIZER.Deserialize<SortedList<string, string>>(Resources.IDS_MONTH_LIST);
          }
          catch (Exception ex)
          {
            Util.Logger.ForDebug.Write(Util.LogLevel.Error, typeof(ConfigUtil).Name, ex.Message);
            // Rethrowing after logging keeps the original exception and stack trace for the
            // caller.
            throw;
          }
        }

        return monthList;
      }
    }

    /// <summary>
    /// 日本語名の月から英語名の月へ変更します。
    /// </summary>
    /// <param name="name">日本語名の月</param>
    /// <returns>英語名の月</returns>
    public static string GetMonthValue(string name)
    {
      if (name == "") { return ""; }

      // Reverse lookup: IndexOfValue finds the position of the display name, and Keys at that
      // position gives the two-digit month key that GetFormatCultureDate uses. A name not in the
      // table makes IndexOfValue return -1, and indexing Keys with -1 throws
      // ArgumentOutOfRangeException.
      return MonthList.Keys[MonthList.IndexOfValue(name)];
    }

    /// <summary>
    /// 表示言語用に日付文字列を生成します。
    /// </summary>
    /// <param name="date">任意の日付</param>
    /// <param name="kind">任意の期間単位</param>
    /// <param name="isSlash">日付文字列をスラッシュ区切りするか？</param>
    /// <returns>日付文字列</returns>
    public static string GetFormatCultureDate(DateTime date, DateKind kind, bool isSlash)
    {
      //年
      string dsYear = date.Year.ToString();
      //月
      string dsMonth = MonthList[date.Month.ToString("00")];
      //日
      string dsDay = date.Day.ToString("00");
      //時
      string dsHour = date.Hour.ToString("00");
      //分
      string dsMinite = date.Minute.ToString("00");
      //秒
      string dsSecond = date.Second.ToString("00");
      //年単位
      string dateSepYear = (isSlash ? "/" : Resources.IDS_DATERANGE_YEAR_LBL);
      //月単位
      string dateSepMonth = (isSlash ? "/" : Resources.IDS_DATERANGE_MONTH_LBL);
      //日単位
      string dateSepDay = (isSlash ? "" : Resources.IDS_DATERANGE_DAY_LBL);
      //時単位
      string dateSepHour = (isSlash ? ":" : Resources.IDS_DATERANGE_HOUR_LBL);
      //分単位
      string dateSepMinite = (isSlash ? ":" : Resources.IDS_DATERANGE_MINUTE_LBL);
      //秒単位
      string dateSepSecond = "";

      // Each finer period adds one more component. Only the final unit label is dropped when the
      // culture is English or isSlash is set; inner separators keep their labels. Example:
      // 2024-03-05 14:07 with Minite and isSlash true gives "2024/" + the month entry for "03" +
      // "/05 14:07".
      switch (kind)
      {
        case DateKind.Year:
          return string.Format("{0}{1}", dsYear, (IsEnglishCulture || isSlash ? "" : dateSepYear));

        case DateKind.Month:
          return string.Format("{0}{1}{2}{3}", dsYear, dateSepYear, dsMonth, (IsEnglishCulture || isSlash ? "" : dateSepMonth));

        case DateKind.Day:
          return string.Format("{0}{1}{2}{3}{4}{5}", dsYear, dateSepYear, dsMonth, dateSepMonth, dsDay, (IsEnglishCulture || isSlash ? "" : dateSepDay));

        case DateKind.Hour:
          return string.Format("{0}{1}{2}{3}{4}{5} {6}{7}", dsYear, dateSepYear, dsMonth, dateSepMonth, dsDay, dateSepDay, dsHour, (IsEnglishCulture || isSlash ? "" : dateSepHour));

        case DateKind.Minite:
          return string.Format("{0}{1}{2}{3}{4}{5} {6}{7}{8}{9}", dsYear, dateSepYear, dsMonth, dateSepMonth, dsDay, dateSepDay, dsHour, dateSepHour, dsMinite, (IsEnglishCulture || isSlash ? "" : dateSepMinite));

        case DateKind.Second:
          return string.Format("{0}{1}{2}{3}{4}{5} {6}{7}{8}{9}{10}", dsYear, dateSepYear, dsMonth, dateSepMonth, dsDay, dateSepDay, dsHour, dateSepHour, dsMinite, dateSepMinite, dsSecond, (IsEnglishCulture || isSlash ? "" : dateSepSecond));

        // Any value outside the defined DateKind members returns an empty string.
        default:
          return "";
      }
    }

    /// <summary>
    /// 単価プロパティ
    /// </summary>
    /// <returns>単価</returns>
    public static double PriceRate
    {
      get
      {
        return Properties.Settings.Default.PriceRate;
      }
      set
      {
        Properties.Settings.Default.PriceRate = value;
        // Save runs on every assignment, so each set persists at once rather than waiting for
        // application exit.
        Properties.Settings.Default.Save();

      }
    }

    /// <summary>
    /// CO2値プロパティ
    /// </summary>
    /// <returns>CO2値</returns>
    public static double Co2Rate
    {
      get
      {
        return Properties.Settings.Default.CO2Rate;
      }
      set
      {
        Properties.Settings.Default.CO2Rate = value;
        Properties.Settings.Default.Save();
      }
    }

    /// <summary>
    /// グラフ単位プロパティ
    /// </summary>
    /// <returns>グラフ単位</returns>
    public static string GraphUnit
    {
      get
      {
        return Properties.Settings.Default.GraphUnit;
      }
      set
      {
        Properties.Settings.Default.GraphUnit = value;
        Properties.Settings.Default.Save();
      }
    }

    /// <summary>
    /// The members run from coarsest to finest period, and GetFormatCultureDate maps each one to a
    /// longer date string.
    /// </summary>
    public enum DateKind
    {
      Year = 0,
      Month = 1,
      Day = 2,
      Hour = 3,
      Minite = 4,
      Second = 5,
    }
  }
}
