using AlmeDex.OBVARIX.Utilities;

/// <summary>
/// Classe che gestisce i filtri di scaricamento delle mail
/// per IMAP
/// </summary>
public class CDownlFilter
{
  /// <summary>
  /// Caratteristiche del filtro
  /// </summary>
  public FilterDownlBy filterBy { get; set; }

  public string filterValue { get; set; }

  public FilterOperator Operator { get; set; }

  /// <summary>
  /// Backed by a field so that an instance created without arguments still carries the default
  /// name.
  /// </summary>
  public string Name { get { return this.name; } set { this.name = value; } }
  private string name = "FilterItem";


  /// <summary>
  /// costruttori
  /// </summary>
  public CDownlFilter()
  {
  }

  /// <summary>
  /// Optional name defaults to "FilterItem", the same value the parameterless constructor leaves in
  /// the backing field.
  /// </summary>
  public CDownlFilter(FilterDownlBy _filterBy, string _filterValue, FilterOperator _Operator, string _name = "FilterItem")
  {
    this.filterBy = _filterBy;
    this.filterValue = _filterValue;
    this.Operator = _Operator;
    this.Name = _name;
  }



}
