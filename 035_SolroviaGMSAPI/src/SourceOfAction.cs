using System;
using Solrovia.GMS_API.Data.OperationResults;

namespace Solrovia.GMS_API
{
    /*****************************************************************************/
    /*! 
     *  \class SourceOfAction
     *  \brief When an activity has been performed, this class shows who performed
     *      the operation.
     *****************************************************************************/
    [Serializable()]
    public class SourceOfAction
    {
        private string m_opDisplayName;
        private int m_opID;
        private string m_workstID;

        /*****************************************************************************/
        /*! 
         *  \brief Constructor for SourceOfAction class.
         *      
         *  \param operatorDisplayName Name of the Operator performing operation.
         *  \param operatorID Identification of the Operator performing operation.
         *  \param workstationId ID of the workstation on which the operation took place.
         *****************************************************************************/
        public SourceOfAction(string operatorDisplayName, int operatorID, string workstationId)
        {
            m_opDisplayName = operatorDisplayName;
            m_opID = operatorID;
            m_workstID = workstationId;
        }

        /*####################################################################################
         *  PROPERTIES
         ####################################################################################*/  

        /*****************************************************************************/
        /*! 
         *  \brief Name of the Operator performing operation.
         *****************************************************************************/
        public string OperatorDisplayName
        {
            get { return m_opDisplayName; }
        }

        /*****************************************************************************/
        /*! 
         *  \brief ID of the Operator performing operation.
         *****************************************************************************/
        public int OperatorID
        {
            get { return m_opID; }
        }

        /*****************************************************************************/
        /*! 
         *  \brief ID of the workstation from which the operation was executed.
         *****************************************************************************/
        public string WorkstationID
        {
            get { return m_workstID; }
        }
    }
}
