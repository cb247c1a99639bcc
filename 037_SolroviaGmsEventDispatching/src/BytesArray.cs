/*
 * Gives the byte form that a queued message appends after its header.
 */
namespace Solrovia.Gms.EventDispatching
{
	public interface BytesArray
	{
		byte[] ToByteArray();
	}
}
