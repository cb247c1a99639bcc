namespace TelmeVan.AccessUI
{
   /// <summary>
   /// Types of results from (re)linking nodes in the drag-and-drop area.
   /// </summary>
   public enum LinkNodeResultType
   {
      /// <summary>Cancel the operation.</summary>
      /// <seealso cref="TelmeVan.AccessUI.LinkNodeResult"/>
      Cancel = -1,

      /// <summary>No change.</summary>
      /// <seealso cref="TelmeVan.AccessUI.LinkNodeResult"/>
      NoChange,

      /// <summary>Move the node.</summary>
      /// <seealso cref="TelmeVan.AccessUI.LinkNodeResult"/>
      Move,

      /// <summary>Copy the node.</summary>
      /// <seealso cref="TelmeVan.AccessUI.LinkNodeResult"/>
      Copy,

      /// <summary>The node's object was read again after a change elsewhere.</summary>
      Updated,

      /// <summary>The node's object no longer exists.</summary>
      Deleted
   }

   /// <summary>
   /// Class for holding result of node operation from drag-and-drop
   /// editing area.
   /// </summary>
   public class LinkNodeResult
   {
      /// <summary>
      /// Construct an unpopulated (no change) result.
      /// </summary>
      public LinkNodeResult()
      {
         // A default result carries no node, so callers must check ResultType before reading
         // ResultLinkNode.
         ResultType = LinkNodeResultType.NoChange;
         ResultLinkNode = null;
      }

      /// <summary>
      /// Construct a populated result.
      /// </summary>
      /// <param name="node">The <see cref="TelmeVan.Access.Common.LinkNode"/>
      /// populated by the drag-and-drop editing area.</param>
      /// <param name="resultType">The type of operation originally requested by the
      /// user of the drag-and-drop editing area.</param>
      public LinkNodeResult(Access.Common.LinkNode node, LinkNodeResultType resultType)
      {
         // The node is stored as given and is not checked against the result type, so a Cancel or
         // NoChange result may still carry a node.
         ResultType = resultType;
         ResultLinkNode = node;
      }

      /// <summary>
      /// Gets or sets the type of result.
      /// </summary>
      public LinkNodeResultType ResultType { get; set; }

      /// <summary>
      /// Gets or sets the <see cref="TelmeVan.Access.Common.LinkNode"/>
      /// populated by the drag-and-drop editing area.
      /// </summary>
      public Access.Common.LinkNode ResultLinkNode { get; set; }
   }
}
