// The application's user settings (saved per user by Settings.Default.Save()).
namespace EnergyViewer.Properties {

    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get { return defaultInstance; }
        }

        // Price unit; Program replaces an empty value with Resources.IDS_PRICE.
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string PriceTanni {
            get { return ((string)(this["PriceTanni"])); }
            set { this["PriceTanni"] = value; }
        }

        // Price per kWh.
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public double PriceRate {
            get { return ((double)(this["PriceRate"])); }
            set { this["PriceRate"] = value; }
        }

        // kg-CO2 per kWh.
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public double CO2Rate {
            get { return ((double)(this["CO2Rate"])); }
            set { this["CO2Rate"] = value; }
        }

        // Axis title of the empty placeholder graph.
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("kWh")]
        public string GraphUnit {
            get { return ((string)(this["GraphUnit"])); }
            set { this["GraphUnit"] = value; }
        }

        // CSV encoding: true = UTF-8, false = the system's ANSI code page.
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool UTF8Encoding {
            get { return ((bool)(this["UTF8Encoding"])); }
            set { this["UTF8Encoding"] = value; }
        }
    }
}
