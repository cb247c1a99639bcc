using System.Collections.Generic;

namespace TelmeVan
{
    /// <summary>
    /// Provide access to a function with a signature of void FunctionName(List[string] s)
    /// </summary>
    /// <param name="listStrings"></param>
    public delegate void voidListSignatureDelegate(List<string> listStrings);
}
