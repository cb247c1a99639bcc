/*
 * Contract for a stored access object. It exposes name, ids, timestamps, parent and link, create,
 * read, update and delete calls, and a way to add itself to a Windows Forms list view.
 */
namespace TelmeVan.Access.Common;

using System;
using System.Windows.Forms;

public interface IAccessBOBase
{
    DateTime CreatedTimeStamp { get; }
    DateTime Modified_TimeStamp { get; }
    string Name { get; }
    string Description { get; }
    short NameSpaceID { get; set; }
    short Node_ID { get; set; }
    int DefaultIcon { get; }
    object Parent { get; }
    LinkNode Link { get; }
    bool SecurityIsDirty { get; set; }
    void Create();
    void Read();
    void Update();
    void Delete();
    void AddControlListViewItem(ListView lv);
    bool IsExposedForMonitorAndControl { get; }
}
