// Stand-in for the third-party gTrackBar control (not served by any registry): a control that
// holds the zoom value Ralvaria.Mapping sets and reads back; it draws nothing.
namespace gTrackBar
{
    public class gTrackBar : System.Windows.Forms.Control
    {
        public int Value { get; set; }
    }
}
