// Stand-in for the commercial Infragistics WinForms controls, written from the project's calls:
// Infragistics.Shared.
namespace Infragistics.Shared
{
    // Step of a date/time spin button.
    public class DateTimeIncrement
    {
        public int Minutes { get; set; }
    }
}
