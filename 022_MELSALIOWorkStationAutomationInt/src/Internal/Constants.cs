namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    public static class Constants
    {
        /// <summary>
        /// This option will allow the compatibility test to be performed using interfaces, instead of concrete types.
        /// </summary>
        public const string InterfaceCompatibilityTestMode = "InterfaceCompatibilityTestMode";

        public const string On = "1";

        public const string Off = "0";

        public const string CallerVersion = "CallerVersion";

        public const string FitTest = "FitTest";

        public const string HostingType = "HostingType";

        public const string IsClientV170 = "IsClientV170";

        public const string TypeCachePath = "TypeCachePath";
    }
}
