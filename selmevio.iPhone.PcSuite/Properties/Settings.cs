namespace selmevio.iPhone.PcSuite.Properties
{
    using System.CodeDom.Compiler;
    using System.Configuration;
    using System.Diagnostics;
    using System.Runtime.CompilerServices;

    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), CompilerGenerated]
    internal sealed class Settings : ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings) SettingsBase.Synchronized(new Settings()));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        [ApplicationScopedSetting, SpecialSetting(SpecialSetting.WebServiceUrl), DebuggerNonUserCode, DefaultSettingValue("http://sync.vendor.example/MobileSyncServer/Service/AddressListService.asmx")]
        public string iPhone_PC_Suite_AddressListService_AddressListService
        {
            get
            {
                return (string) this["iPhone_PC_Suite_AddressListService_AddressListService"];
            }
        }
    }
}
