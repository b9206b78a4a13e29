namespace PortalClient.DüngeportalV3_071219
{
    // The contract types this version shares with DüngeportalV3 and DüngeportalV3_Dez20.
    public class ErrorDetails : DüngeportalV3.ErrorDetails { }

    public class DateFormatConverter : DüngeportalV3.DateFormatConverter { }

    public class BilanzResponseZeile : DüngeportalV3_Dez20.BilanzResponseZeile { }

    public class BilanzIbwResponse : DüngeportalV3_Dez20.BilanzIbwResponse { }
}
