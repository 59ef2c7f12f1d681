namespace ESRemoteEpcIF.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0" +
        ".0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_rtcwTimeout {
            get {
                return ((int)(this["s_rtcwTimeout"]));
            }
            set {
                this["s_rtcwTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_rtcrTimeout {
            get {
                return ((int)(this["s_rtcrTimeout"]));
            }
            set {
                this["s_rtcrTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_verTimeout {
            get {
                return ((int)(this["s_verTimeout"]));
            }
            set {
                this["s_verTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int c_startrecTimeout {
            get {
                return ((int)(this["c_startrecTimeout"]));
            }
            set {
                this["c_startrecTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("600000")]
        public int c_stoprecTimeout {
            get {
                return ((int)(this["c_stoprecTimeout"]));
            }
            set {
                this["c_stoprecTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_rsTimeout {
            get {
                return ((int)(this["s_rsTimeout"]));
            }
            set {
                this["s_rsTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_modeTimeout {
            get {
                return ((int)(this["s_modeTimeout"]));
            }
            set {
                this["s_modeTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_wTimeout {
            get {
                return ((int)(this["s_wTimeout"]));
            }
            set {
                this["s_wTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int s_rTimeout {
            get {
                return ((int)(this["s_rTimeout"]));
            }
            set {
                this["s_rTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int c_resetTimeout {
            get {
                return ((int)(this["c_resetTimeout"]));
            }
            set {
                this["c_resetTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("600000")]
        public int c_outrecTimeout {
            get {
                return ((int)(this["c_outrecTimeout"]));
            }
            set {
                this["c_outrecTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int c_clralmTimeout {
            get {
                return ((int)(this["c_clralmTimeout"]));
            }
            set {
                this["c_clralmTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("5000")]
        public int c_clrerrTimeout {
            get {
                return ((int)(this["c_clrerrTimeout"]));
            }
            set {
                this["c_clrerrTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1000")]
        public int sendCmdTimeout {
            get {
                return ((int)(this["sendCmdTimeout"]));
            }
            set {
                this["sendCmdTimeout"] = value;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("500")]
        public int connectTimeoutTime {
            get {
                return ((int)(this["connectTimeoutTime"]));
            }
            set {
                this["connectTimeoutTime"] = value;
            }
        }
    }
}
