namespace PortalClient.DBProxyClient
{
    using System = global::System;

    /// <summary>
    /// A tracking device as the device list of 003 (ucTrackingGeraete) shows it: its label, the
    /// time of its last position, and the commands of its edit and delete buttons.
    /// </summary>
    public class TrackingGeraet
    {
        public string label { get; set; }

        public System.DateTime trackedAt { get; set; }

        public System.Windows.Input.ICommand Edit { get; set; }

        public System.Windows.Input.ICommand Delete { get; set; }
    }
}
