/*
 * Serializable value object that identifies one point by its site, area and point number, plus its
 * type. The numeric defaults are the maximum of each type: site 0xFFFF, area 255 and point 255.
 * The setters accept any value.
 */
using System;

namespace Solrovia.GMS_API.Data
{
    [Serializable()]
    public class Point
    {
        private UInt16 m_siteNumber = 0xFFFF;
        private byte m_areaNumber = 255;
        private byte m_pointNumber = 255;
        /// <summary>
        /// BuildingManagementSystem is ePointType value 0, the same value an unset enum field would
        /// hold.
        /// </summary>
        private ePointType m_pointType = ePointType.BuildingManagementSystem;

        public UInt16 SiteNumber
        {
            get
            {
                return m_siteNumber;
            }
            set
            {
                m_siteNumber = value;
            }  
        }

        public byte AreaNumber
        {
            get
            {
                return m_areaNumber;
            }
            set
            {
                m_areaNumber = value;
            }  
        }

        public byte PointNumber
        {
            get
            {
                return m_pointNumber;
            }
            set
            {
                m_pointNumber = value;
            }    
        }

        public ePointType PointType
        {
            get
            {
                return m_pointType;
            }
            set
            {
                m_pointType = value;
            }    
        }

        public Point() { }
    }
}
