/*
 * Formats a Genuine Channels event as one line of text. The line holds the event type and the
 * remote host, or <unknown> when no host is given. When the event carries an exception, it also
 * holds the exception's type name and full text.
 */
using System;
using Belikov.GenuineChannels.DotNetRemotingLayer;

namespace TelmeVan.Services.GenuineChannels {
	public class GenuineChannelsHelper
	{
        [System.ComponentModel.Localizable(false)]
        static public string Describe(GenuineEventArgs args)
		{
			if (args.SourceException == null)
				return string.Format("Global Channel event: {0} Remote host: {1}", 
                    args.EventType, args.HostInformation == null ? 
                        "<unknown>" : args.HostInformation.ToString());

			return string.Format("Global Channel event: {0} Remote host: {1} Exception({2}): {3}", 
			    args.EventType, args.HostInformation == null ? 
                              "<unknown>" : args.HostInformation.ToString(),
               args.SourceException.GetType().ToString(), 
			    args.SourceException);
		}
	}
}
