/*
 * Abstract base whose Description returns null unless a subclass overrides it.
 */
using System;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public abstract class SCPReplyStatusReplyBase
	{
		public virtual string Description
		{
			get
			{
				return null;
			}
		}
	}
}
