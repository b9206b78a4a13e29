/*
 * Gives this namespace its own names for the shared request, fertiliser, error and date types
 * through empty subclasses; the inherited FromJson still returns the base types.
 */
namespace PortalClient.DüngeportalV3_BisDez
{
    // The contract types this version shares with DüngeportalV3 and DüngeportalV3_Dez20.
    public class AbstractRequest : DüngeportalV3.AbstractRequest { }

    public class DuengerContainer : DüngeportalV3.DuengerContainer { }

    public class ErrorDetails : DüngeportalV3.ErrorDetails { }

    public class DateFormatConverter : DüngeportalV3.DateFormatConverter { }

    public class BilanzResponseZeile : DüngeportalV3_Dez20.BilanzResponseZeile { }

    public class BilanzIbwResponse : DüngeportalV3_Dez20.BilanzIbwResponse { }
}
