namespace AlnoDor.My {
    // What the VB compiler generates for the My namespace (the static My module and the settings class).
    internal static class MyProject {
        internal static readonly MyComputer Computer = new MyComputer();
    }

    internal sealed class MySettings : global::System.Configuration.ApplicationSettingsBase {
        internal static readonly MySettings Default = new MySettings();
    }
}
