/*
 * An exception that carries only the message its caller supplies and adds no other data.
 */
using System;

namespace TelmeVan.AccessUI.Objects.Exceptions
{
    public class PluginRefreshException : Exception
    {
        public PluginRefreshException(string message) : base(message)
        {
        }
    }
}
