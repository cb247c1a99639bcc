using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
  /// <summary>
  /// Members are serialized by name through WCF, so renaming one breaks clients still sending the
  /// old name.
  /// </summary>
  [DataContract]
  public enum IDSynchronizeType
  {
    /// <summary>
    /// Item not on server just in the local database
    /// </summary>
    [EnumMember()]
    NotAtServer,
    /// <summary>
    /// Item exists on the server but needs an update
    /// </summary>
    [EnumMember()]
    UpdateFromServer,
    /// <summary>
    /// Item is at the same version as the server
    /// </summary>
    [EnumMember()]
    UpToDate
  }
}
