/*
 * Reads and writes application settings kept as child elements of a root element named
 * SystemSettings, in the file SystemSettings.xml inside the folder given by SavePath. Each
 * accessor loads the file afresh through getXML, so every call sees the current contents, and
 * saveSetting writes the whole document back to the same path. Lookups build XPath expressions by
 * joining the given key or attribute names onto SystemSettings/, so keys are element paths
 * relative to the root.
 */
using System;

using System.Xml;

namespace DataAccess
{
    /// <summary>
    /// 系统设置
    /// </summary>
    public class SystemSettings
    {
        /// <summary>
        /// 配置文件路径
        /// </summary>
        private static string oSavePath = "";
        public SystemSettings()
        {

        }

        /// <summary>
        /// 连接字符串
        /// </summary>
        public static string getConnectString
        {
            get
            {
                // A missing connectstring node yields an empty string rather than an exception,
                // because getSetting reads InnerText only when the node exists.
                return getSetting("connectstring");
            }
        }

        /// <summary>
        /// 得到节点属性值
        /// </summary>
        /// <param name="SettingKey"></param>
        /// <param name="AttributeName"></param>
        /// <returns></returns>
        public static string getSettingAttribute(string SettingKey, string AttributeName)
        {
            XmlDocument oXML = getXML();
            // A missing node or a missing attribute throws a NullReferenceException here, unlike
            // getSetting, which falls back when the node is absent.
            return oXML.SelectSingleNode("SystemSettings/" + SettingKey).Attributes[AttributeName].Value;
        }

        /// <summary>
        /// 得到节点
        /// </summary>
        /// <param name="SettingKey"></param>
        /// <returns></returns>
        public static XmlNode getSettingNode(string SettingKey)
        {
            XmlDocument oXML = getXML();
            return oXML.SelectSingleNode("SystemSettings/" + SettingKey);
        }

        /// <summary>
        /// 得到节点列表
        /// </summary>
        /// <returns></returns>
        public static XmlNodeList getSettingNodes()
        {
            XmlDocument oXML = getXML();
            // ChildNodes holds every child node of the root, so comments and text nodes come back
            // alongside the setting elements.
            return oXML.SelectSingleNode("SystemSettings").ChildNodes;
        }

        /// <summary>
        /// 得到节点列表
        /// </summary>
        /// <param name="AttributeName"></param>
        /// <returns></returns>
        public static XmlNodeList getSettingNodes(string AttributeName)
        {
            XmlDocument oXML = getXML();
            return oXML.SelectNodes("SystemSettings/*[@" + AttributeName + "]");
        }

        /// <summary>
        /// 得到指定节点列表      
        /// </summary>
        /// <param name="AttributeName">AttributeName</param>
        /// <param name="AttributeValue">AttributeValue</param>
        /// <returns></returns>
        public static XmlNodeList getSettingNodes(string AttributeName, string AttributeValue)
        {
            XmlDocument oXML = getXML();
            return oXML.SelectNodes("SystemSettings/*[@" + AttributeName + "='" + AttributeValue + "']");
        }



        /// <summary>
        /// 得到设置值
        /// </summary>
        /// <param name="SettingKey"></param>
        /// <returns></returns>
        public static string getSetting(string SettingKey)
        {
            XmlDocument oXML = getXML();
            XmlNode oNode = oXML.SelectSingleNode("SystemSettings/" + SettingKey);
            string tmpValue = "";
            if (oNode != null)
            {
                tmpValue = oNode.InnerText;
            }
            oXML = null;
            return tmpValue;
        }

        /// <summary>
        /// 保存设置值
        /// </summary>
        /// <param name="SettingKey">SettingKey</param>
        /// <param name="SettingValue">SettingValue</param>
        public static void saveSetting(string SettingKey, string SettingValue)
        {
            XmlDocument oXML = getXML();
            XmlNode oNode = oXML.SelectSingleNode("SystemSettings/" + SettingKey);
            if (oNode != null)
            {
                oNode.InnerText = SettingValue;
            }
            // The document is written back even when the key was not found, with no setting value
            // changed.
            oXML.Save(SavePath + "SystemSettings.xml");
            oXML = null;
        }

        /// <summary>
        /// 得到XMLDocument对象
        /// </summary>
        /// <returns></returns>
        public static XmlDocument getXML()
        {
            XmlDocument xmldoc = new XmlDocument();
            // With no resolver, external resources such as a referenced DTD are not fetched while
            // the file loads.
            xmldoc.XmlResolver = null;
            xmldoc.Load(SavePath + "SystemSettings.xml");
            return xmldoc;
        }

        /// <summary>
        /// 配置文件路径
        /// </summary>
        public static string SavePath
        {
            get
            {
                // An empty stored path means unset, so the application base directory is used and
                // remembered.
                if (oSavePath == "")
                {
                    oSavePath = AppDomain.CurrentDomain.BaseDirectory;
                }
                // A separator is appended so that file names can be joined on directly: C:\app
                // becomes C:\app/, while a path already ending in / or \ is left alone.
                if (!oSavePath.EndsWith("/") && !oSavePath.EndsWith("\\"))
                    oSavePath += "/";
                return oSavePath;
            }
            set
            {
                oSavePath = value;
            }
        }
    }
}
