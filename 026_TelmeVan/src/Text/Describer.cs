/*
 * Builds plain-text diagnostic descriptions of assemblies, assembly names, exceptions, remoting
 * channels and dictionaries by appending labelled values to a StringBuilder. Each Describe
 * overload creates a builder, calls the matching Append and returns the text. Append overloads
 * call each other: an assembly appends its AssemblyName, a channel appends its property
 * dictionary, and an exception can append its inner exceptions.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.Reflection;
using System.Runtime.Remoting.Channels;

namespace TelmeVan.Text
{
    public class Describer
    {
        #region Instance
        /// <summary>
        /// All callers share one Describer, created through the nested Embedded class.
        /// </summary>
        public static readonly Describer Instance = Embedded.Instance;

        private class Embedded
        {
            internal static readonly Describer Instance = new Describer();
        }
        #endregion

        public string Describe(Assembly a, string delimeter)
        {
            StringBuilder sb = new StringBuilder();
            // Each "Key=value" pair ends with the delimiter. The AssemblyName block is appended
            // directly after the Location pair.
            Append(a, sb, delimeter);
            return sb.ToString();
        }
        [Localizable(false)]
        public static void Append(Assembly a, StringBuilder sb, string delimeter)
        {
            sb.Append("Assembly: ");
            sb.Append("CodeBase=")
                .Append(a.CodeBase)
                .Append(delimeter);

            sb.Append("EntryPoint=")
                .Append(a.EntryPoint)
                .Append(delimeter);

            sb.Append("EscapedCodeBase=")
                .Append(a.EscapedCodeBase)
                .Append(delimeter);

            sb.Append("Evidence=")
                .Append(a.Evidence)
                .Append(delimeter);

            sb.Append("FullName=")
                .Append(a.FullName)
                .Append(delimeter);

            sb.Append("GlobalAssemblyCache=")
                .Append(a.GlobalAssemblyCache)
                .Append(delimeter);

            sb.Append("ImageRuntimeVersion=")
                .Append(a.ImageRuntimeVersion)
                .Append(delimeter);

            sb.Append("Location=")
                .Append(a.Location)
                .Append(delimeter);

            // The assembly's name details follow in the same builder, so one string holds both
            // blocks.
            Append(a.GetName(), sb, delimeter);
        }
        [Localizable(false)]
        public static void Append(AssemblyName name, StringBuilder sb, string delimeter)
        {
            sb.Append("AssemblyName: ");
            sb.Append("CodeBase=")
                .Append(name.CodeBase)
                .Append(delimeter);

            sb.Append("CultureInfo.DisplayName=")
                .Append(name.CultureInfo.DisplayName)
                .Append(delimeter);

            sb.Append("EscapedCodeBase=")
                .Append(name.EscapedCodeBase)
                .Append(delimeter);

            sb.Append("FullName=")
                .Append(name.FullName)
                .Append(delimeter);

            sb.Append("Name=")
                .Append(name.Name)
                .Append(delimeter);

            // Version is the final pair and gets no trailing delimiter, so the full description
            // ends without one.
            sb.Append("Version=")
                .Append(name.Version);
        }

        #region Exception
        /// <summary>
        /// Null args or a null Exception yield an empty string. Otherwise the inner exception chain
        /// is included.
        /// </summary>
        public string Describe(System.Threading.ThreadExceptionEventArgs args)
        {
            if (args != null && args.Exception != null)
            {
                return this.Describe(args.Exception, true);
            }

            return string.Empty;
        }
        public string Describe(Exception ex)
        {
            return this.Describe(ex, false);
        }

        public string Describe(Exception ex, bool recurse)
        {
            StringBuilder sb = new StringBuilder();
            this.Append(ex, sb, recurse);
            return sb.ToString();
        }
        [Localizable(false)]
        public void Append(Exception ex, StringBuilder sb, bool recurse)
        {
            // A null exception appends nothing, which also ends the recursion down the inner
            // exception chain.
            if (ex == null)
            {
                return;
            }

            sb.Append(ex.Message)
                .Append(Environment.NewLine);
            sb.Append("type=")
                .Append(ex.GetType())
                .Append(": source=")
                .Append(ex.Source)
                .Append(": targetSite=")
                .Append(ex.TargetSite)
                .Append(Environment.NewLine);
            sb.Append(ex.StackTrace);

            // Each level adds two blank lines and an "Inner Exception" header, then recurses. A
            // chain of three exceptions produces two such headers.
            if (recurse && ex.InnerException != null)
            {
                sb.Append(Environment.NewLine);
                sb.Append(Environment.NewLine);
                sb.Append("Inner Exception").Append(Environment.NewLine);
                this.Append(ex.InnerException, sb,recurse);
            }
        }
        #endregion

        public static string Describe(IChannel channel, bool includeProperties)
        {
            StringBuilder sb = new StringBuilder();
            Append(channel, sb, includeProperties);
            return sb.ToString();
        }
        [Localizable(false)]
        public static void Append(IChannel channel,
            StringBuilder sb, bool includeProperties)
        {
            // A null channel or builder adds nothing and raises no error.
            if (channel != null && sb != null)
            {
                sb.Append("Name=").Append(channel.ChannelName);
                sb.Append(" Priority=").Append(channel.ChannelPriority);

                if (includeProperties)
                {
                    // Only channels derived from BaseChannelObjectWithProperties expose a property
                    // dictionary. Other channels get the name and priority only.
                    BaseChannelObjectWithProperties chanPropObj =
                        channel as BaseChannelObjectWithProperties;

                    if (chanPropObj != null)
                    {
                        sb.Append(Environment.NewLine);
                        Append(chanPropObj.Properties, sb, "=", Environment.NewLine);
                    }
                }
            }
        }
        [Localizable(false)]
        public static void Append(IDictionary dictionary,
            StringBuilder sb, string keyValueSeparator,
            string dictionaryEntrySeparator)
        {
            if (dictionary != null && sb!=null)
            {
                sb.Append("Properties(")
                    .Append(dictionary.Values.Count)
                    .Append(")")
                    .Append(dictionaryEntrySeparator);
                int cnt = 0;
                // The separator count is one less than the entry count. With 3 entries colCnt is
                // 2, so separators follow only the first and second entries and none trails.
                int colCnt = dictionary.Values.Count - 1;
                foreach (DictionaryEntry de in dictionary)
                {
                    sb.Append(de.Key)
                        .Append(keyValueSeparator)
                        .Append(de.Value);
                    if (cnt < colCnt)
                    {
                        sb.Append(dictionaryEntrySeparator);
                    }
                    cnt++;
                }
            }
        }
 
    }
}
