namespace AlmeDex.OBVARIX.DashBoard.Common
{
    public partial class XmlValidator
    {
        /// <summary>What XmlValidator.Validate returns: 0 valid, 1 valid with warnings, 2 errors.</summary>
        public enum ValidateResultType
        {
            XmlValidatedSuccesfully = 0,
            XmlValidatedWarning = 1,
            XmlValidatedError = 2
        }
    }
}
