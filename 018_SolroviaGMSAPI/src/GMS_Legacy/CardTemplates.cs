/*
 * Returns the card template at the given index by passing it straight to ReadCardOpnsFile.
 */
using Solrovia.Peripherals.Common;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.GMS_Legacy
{
	public partial class CardTemplates
	{
		public static CardTemplate GetCardTemplate(int templateIndex)
		{
			return ReadCardOpnsFile(templateIndex);
		}
	}
}
