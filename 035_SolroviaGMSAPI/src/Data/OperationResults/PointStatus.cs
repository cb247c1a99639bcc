/*
 * Carries a point's state and alarm as a pair fixed at construction; with the parameterless
 * constructor both stay Unknown, and no setter changes them later.
 */
namespace Solrovia.GMS_API.Data.OperationResults
{
	/// <summary>
	/// Summary description for PointInfo.
	/// </summary>
	[System.Serializable]
	public class PointStatus
	{
		private ePointState m_pointState	= ePointState.Unknown;
		private ePointAlarm m_pointAlarm	= ePointAlarm.Unknown;

		public PointStatus() { }
		public PointStatus( ePointState state, ePointAlarm alarm )
		{
			m_pointState	= state;
			m_pointAlarm	= alarm;
		}
		
		public ePointState State	{ get { return m_pointState; } }
		public ePointAlarm Alarm	{ get { return m_pointAlarm; } }
	}
}
