/*
 * Lets handlers receive an exception and return a bool to the caller.
 */
using System;

namespace TelmeVan.ExceptionHandling
{
    public interface IExceptionHandler
    {
        bool Handle(Exception ex);
    }
}
