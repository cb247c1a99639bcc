/*
 * Services the main window offers to other code: the logged-in user principal and identity, shared
 * image lists, the IAsi instance, opening a cardholder view, and a lookup of open forms by type.
 */
namespace TelmeVan.Access.Common;

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Web.Security;
using TelmeVan.Common.Security;

public interface IMainFormAccessMethods
{
    RolePrincipal CurrentlyLoggedInUserPrincipal { get; set; }
    IDIdentity CurrentlyLoggedInUserIdentity { get; set; }
    ImageList LargeImageList();
    ImageList SmallImageList();
    void RefreshImageLists();
    IAsi GetASI();
    IntPtr OpenCardholderInRunner(int screenDesignId, long cardholderId, bool enableNewButton);
    bool IsInDemo();
    bool IsFormTypeOpen(Type formType, out List<Form> formInstance);
}
