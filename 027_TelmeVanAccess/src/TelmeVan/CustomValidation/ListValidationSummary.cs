using System.ComponentModel;

namespace TelmeVan.CustomValidation
{
    /// <summary>
    /// The summary of a form's failed validators as a list; the card dialog declares one and
    /// calls none of its members.
    /// </summary>
    public class ListValidationSummary : Component
    {
    }
}
