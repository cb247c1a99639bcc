using System;

using Solrovia.GMS_API.GMS_Legacy;

namespace Solrovia.GMS_API.ServerEnvironment
{
	/// <summary>
	/// Provides Access methods to read the systems configuration.
	/// </summary>	
    public class SystemParametersManager : MarshalByRefObject
	{
		/// <summary>
		/// Each call reads the parameters block again, with no caching here.
		/// </summary>
		public SystemParameters GetSysParamsBlock()
		{
			return SystemParametersReader.GetSystemParametersBlock();
		}		
	}
}
