// Stand-in for Saxon's .NET API (Saxon.Api), which no registry serves here: only the members that
// 002 XmlReaderClass.Xml2Html calls, handing the work on to System.Xml.Xsl.XslCompiledTransform
// (XSLT 1.0 stylesheets).
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Xsl;

namespace Saxon.Api
{
  public class Processor
  {
    public XsltCompiler NewXsltCompiler() { return new XsltCompiler(); }

    public Serializer NewSerializer(Stream output) { return new Serializer(output); }
  }

  public class XsltCompiler
  {
    public XsltExecutable Compile(Stream stylesheet)
    {
      var xslt = new XslCompiledTransform();
      using (XmlReader reader = XmlReader.Create(stylesheet))
        xslt.Load(reader);
      return new XsltExecutable(xslt);
    }
  }

  public class XsltExecutable
  {
    readonly XslCompiledTransform xslt;

    internal XsltExecutable(XslCompiledTransform xslt) { this.xslt = xslt; }

    public Xslt30Transformer Load30() { return new Xslt30Transformer(xslt); }
  }

  public class Xslt30Transformer
  {
    readonly XslCompiledTransform xslt;

    internal Xslt30Transformer(XslCompiledTransform xslt) { this.xslt = xslt; }

    /// <summary>Transforms the document read from input and writes the result, as the stylesheet's
    /// xsl:output asks, to the serializer's stream (UTF-8 without a byte order mark).</summary>
    public void ApplyTemplates(Stream input, Serializer destination)
    {
      XmlWriterSettings settings = xslt.OutputSettings.Clone();
      if (settings.Encoding.CodePage == Encoding.UTF8.CodePage)
        settings.Encoding = new UTF8Encoding(false);
      settings.CloseOutput = false;
      using (XmlReader reader = XmlReader.Create(input, new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore }))
      using (XmlWriter writer = XmlWriter.Create(destination.Output, settings))
        xslt.Transform(reader, writer);
    }
  }

  public class Serializer
  {
    internal readonly Stream Output;

    internal Serializer(Stream output) { Output = output; }
  }
}
