/*
 * Contract for objects that can render themselves as raw message bytes.
 */
namespace Solrovia.Gms.EventReceiving 
{
	public interface BytesArray
	{
		byte[] ToByteArray();
	}
}
