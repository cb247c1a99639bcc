// The ids the access UI (028) reads on these tables under names of their own. This part cannot
// see the access layer's enums, so each number is written out with the name it comes from.
namespace TelmeVan.Premisys
{
    public partial class SCPType
    {
        /// <summary>A Ralvaria controller: TelmeVan.Access.Common.ScpType.RalvariaController.</summary>
        public const short Ralvaria = 67;

        /// <summary>
        /// The panels whose cabinet boards the rack armour demo filter keeps:
        /// ScpType.RACK_ARMOR.
        /// </summary>
        public const short Premisys = 129;

        /// <summary>The panels of the global access areas: ScpType.AccessArea (a next free number).</summary>
        public const short AccessArea = 70;
    }

    public partial class TransactionSourceType
    {
        /// <summary>A property change: MercurySCPTransSrcType.Property (a next free number).</summary>
        public const short Property = 160;

        /// <summary>A trigger: MercurySCPTransSrcType.tranSrcTrigger.</summary>
        public const short Trigger = 17;
    }

    public partial class NameSpace
    {
        /// <summary>The kinds of node the access UI reads by namespace, as NameSpaceIdEnum numbers them.</summary>
        public enum Kind : short
        {
            ResidentDoorGroups = NameSpaceIdEnum.ResidentDoorGroup
        }

        public const Kind ResidentDoorGroups = Kind.ResidentDoorGroups;
    }

    public static class NameSpaceKindExtensions
    {
        /// <summary>The NameSpace_ID of the nodes of this kind.</summary>
        public static short Id(this NameSpace.Kind kind)
        {
            return (short)kind;
        }
    }

    /// <summary>The namespaces Node.GetNode is asked for by kind of node.</summary>
    public static class NodeType
    {
        public const short Controller = NameSpaceIdEnum.SCP;
    }
}
