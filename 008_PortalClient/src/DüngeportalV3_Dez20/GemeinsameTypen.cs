namespace PortalClient.DüngeportalV3_Dez20
{
    // The contract types this version shares with DüngeportalV3.
    public class AbstractRequest : DüngeportalV3.AbstractRequest { }

    public class DuengerContainer : DüngeportalV3.DuengerContainer { }

    public class ErrorDetails : DüngeportalV3.ErrorDetails { }

    public class DateFormatConverter : DüngeportalV3.DateFormatConverter { }
}
