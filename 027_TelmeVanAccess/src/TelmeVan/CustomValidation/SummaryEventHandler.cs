namespace TelmeVan.CustomValidation
{
    /// <summary>Represents the SummarizeEventHandler, which handles the Summarize event .</summary>
    public delegate void SummarizeEventHandler(object sender, SummarizeEventArgs e);
}
