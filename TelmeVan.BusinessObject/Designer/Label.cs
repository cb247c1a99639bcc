using System.Drawing;
using System.Windows.Forms;
using TelmeVan.BusinessObject.Utilities.Masking;

namespace TelmeVan.BusinessObject.Designer
{
    /// <summary>
    /// The designer's label: a Windows Forms label that can be bound to a business object's field
    /// (Relation, RelTreeNode) and shows its text in FontColor.
    /// </summary>
    public class Label : System.Windows.Forms.Label
    {
        public Color FontColor
        {
            get { return ForeColor; }
            set { ForeColor = value; }
        }

        public bool IsBindable { get; set; }
        public bool IsBounded { get; set; }
        public bool IsDirty { get; set; }
        public string Relation { get; set; }
        public TreeNode RelTreeNode { get; set; }
        public MaskType MaskType { get; set; }
    }

    /// <summary>The designer's group box.</summary>
    public class GroupBox : System.Windows.Forms.GroupBox
    {
    }
}
