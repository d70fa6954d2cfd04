/*
 * Validates an XML string against a schema set built from two XSD files and records schema errors
 * and warnings. Validate resets the state, parses the text, validates it through
 * ValidationEventHandler and maps the counts to a ValidateResultType value returned as int.
 * GetErrorMsg and GetWarningMsg read the messages of the latest Validate call, so call them after
 * it.
 */
using AlmeDex.OBVARIX.DashBoard.Common;
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Schema;

namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class XmlValidator
    {
        // エラーメッセージ数
        private int err_num;
        // 警告メッセージ数
        private int war_num;
        // エラーメッセージ一覧
        private List<string> err_msg;
        // 警告メッセージ一覧
        private List<string> war_msg;
        public XmlValidator() 
        {
            err_msg = new List<string>();
            war_msg = new List<string>();
        }
        /// <summary>
        /// XSDにより、引数のXMLを検証を行う
        /// </summary>
        public int Validate(string xml, string xsd_file, string core_schema_xsd)
        {
            // Reset on every call so counts and messages from an earlier Validate never carry into
            // this result.
            err_num = 0;
            war_num = 0;
            err_msg.Clear();
            war_msg.Clear();

            System.Xml.Linq.XDocument xdoc = null;
            System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
            settings.DtdProcessing = System.Xml.DtdProcessing.Ignore;
            settings.ValidationType = System.Xml.ValidationType.Schema;
            System.Xml.Schema.ValidationEventHandler eh = new System.Xml.Schema.ValidationEventHandler(ValidationEventHandler);
            try
            {
                // The string is encoded as UTF-8 bytes before parsing; a malformed document throws
                // here and ends in the general catch.
                xdoc = System.Xml.Linq.XDocument.Load(
                                System.Xml.XmlReader.Create(
                                    new System.IO.MemoryStream(Encoding.UTF8.GetBytes(xml)), settings));

                System.Xml.Schema.XmlSchemaSet sc = new System.Xml.Schema.XmlSchemaSet();
                // The first schema is loaded by path; the core schema is added from an opened
                // stream with DTD processing ignored.
                sc.Add(null, xsd_file);

                using (System.IO.FileStream fs = System.IO.File.OpenRead(core_schema_xsd)) // Core.xsdは取ってくる
                {
                    System.Xml.XmlReaderSettings settings2 = new System.Xml.XmlReaderSettings();
                    settings2.DtdProcessing = System.Xml.DtdProcessing.Ignore;
                    using (System.Xml.XmlReader reader = System.Xml.XmlReader.Create(fs, settings2))
                    {
                        sc.Add(null, reader);
                    }
                }
                // With a handler supplied, validation problems go to ValidationEventHandler
                // instead of being thrown, so the counts decide the result below.
                xdoc.Validate(sc, eh);
                // Errors take precedence: 1 error and 2 warnings return XmlValidatedError, while 0
                // errors and 1 warning return XmlValidatedWarning.
                if (err_num == 0 && war_num > 0)
                {
                    // 警告が有ったら
                    return (int)ValidateResultType.XmlValidatedWarning;
                }
                else if (err_num > 0)
                {
                    // エラー発生
                    return (int)ValidateResultType.XmlValidatedError;
                }
                else
                {
                    // 正常終了
                    return (int)ValidateResultType.XmlValidatedSuccesfully;
                }
            }
            catch (System.Xml.Schema.XmlSchemaValidationException xve)
            {
                // Exceptions add a message but leave err_num unchanged; the returned error code
                // and GetErrorMsg still report them.
                err_msg.Add(xve.Message);
                return (int)ValidateResultType.XmlValidatedError;
            }
            catch (Exception e)
            {
                err_msg.Add(e.Message);
                return (int)ValidateResultType.XmlValidatedError;
            }
        }
        /// <summary>
        /// XmlSchemaValidationException のイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ValidationEventHandler(object sender, System.Xml.Schema.ValidationEventArgs e)
        {
            // Each event raises the count for its severity and stores its text in the matching
            // list.
            switch (e.Severity)
            {
                case System.Xml.Schema.XmlSeverityType.Error:
                    err_num++;
                    err_msg.Add(e.Message);
                    break;
                case System.Xml.Schema.XmlSeverityType.Warning:
                    war_num++;
                    war_msg.Add(e.Message);
                    break;
            }
        }

        public string GetErrorMsg()
        {
            string msg = "";
            // Every message is followed by a newline, so two errors give two newline-terminated
            // lines and no errors give an empty string.
            foreach (string s in err_msg) msg += s + System.Environment.NewLine;
            return msg;
        }

        public string GetWarningMsg()
        {
            string msg = "";
            foreach (string s in war_msg) msg += s + System.Environment.NewLine;
            return msg;
        }
    }
}
