using System.Configuration;

namespace AmplifierControl.Properties
{
    /// <summary>
    /// The user settings of Settings.settings.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>Window position; -1 centres the window.</summary>
        [UserScopedSetting]
        [DefaultSettingValue("-1")]
        public int WindowX
        {
            get { return (int)this["WindowX"]; }
            set { this["WindowX"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("-1")]
        public int WindowY
        {
            get { return (int)this["WindowY"]; }
            set { this["WindowY"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool StopOnErrors
        {
            get { return (bool)this["StopOnErrors"]; }
            set { this["StopOnErrors"] = value; }
        }

        /// <summary>Auto tab polling interval in ms.</summary>
        [UserScopedSetting]
        [DefaultSettingValue("500")]
        public int UpdateRate
        {
            get { return (int)this["UpdateRate"]; }
            set { this["UpdateRate"] = value; }
        }

        /// <summary>The last chosen device, chosen again after a scan.</summary>
        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string AmpBoardId
        {
            get { return (string)this["AmpBoardId"]; }
            set { this["AmpBoardId"] = value; }
        }
    }
}
