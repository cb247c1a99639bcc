/*
 * Delegate type pairing a string with a TimeSpan; the using supplies TimeSpan.
 */
using System;

namespace TelmeVan
{
    public delegate void VoidStringTimeSpanSigntureHandler(string s, TimeSpan ts);
}
