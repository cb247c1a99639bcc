// Stand-in for the maker's Decryptor (036 Connection calls it for a "++" database password). Its
// algorithm is not in these files and is not rebuilt, since it hides the maker's strings: an
// encrypted password is refused, while a plain one in GMS_COMPONENTS/DbConnection works.
namespace UtilitiesClasses
{
	public static class Decryptor
	{
		public static string DecryptPassword(string encrypted, byte[] keys, string clientName)
		{
			throw new System.NotSupportedException("Encrypted database passwords are not supported by this build.");
		}
	}
}
