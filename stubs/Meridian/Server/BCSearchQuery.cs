// Stand-in for the host API (not the real product): a search query: property filters, document
// types, search area and the references to follow (see BCRepository.ExecuteQuery).
using System;
using System.Collections.Generic;
using System.Linq;

namespace FenveTor.InnoCielo.Meridian.Server
{
  public partial class BCSearchQuery : BCObject
  {
    readonly List<BCPropertyFilter> filters = new List<BCPropertyFilter>();
    string area;

    public BCSearchQuery(BCRepository repository) : base(repository)
    {
      DocumentTypeFilters = new BCCollection<BCDocumentType>(new BCDocumentType[0], t => t.Name, t => { });
    }

    public BCPropertyFilter NewPropertyFilter()
    {
      var filter = new BCPropertyFilter(Repository);
      filters.Add(filter);
      return filter;
    }

    /// <summary>The document types to find; none means all.</summary>
    public BCCollection<BCDocumentType> DocumentTypeFilters { get; private set; }

    /// <summary>True: a document must meet one of the property filters, not all.</summary>
    public bool LogicalOR { get; set; }

    /// <summary>The stand-in's searches are never limited to a project scope.</summary>
    public bool ShowOutOfScopeDocs { get; set; }

    public RefInclusionKind IncludeReferenced { get; set; }
    public BCDocRefType DocRefType { get; set; }
    public RefDirectionKind DocRefDirection { get; set; }

    /// <summary>Only documents below the folder with this path.</summary>
    public void LimitSearchArea(SearchAreaKind kind, string folderPath)
    {
      area = folderPath.TrimEnd('\\') + "\\";
    }

    internal bool Matches(VaultObject document)
    {
      return (DocumentTypeFilters.Count == 0 || DocumentTypeFilters.IndexOf(document.Type) >= 0)
        && (area == null || new BCDocument(Repository, document).Path.StartsWith(area, StringComparison.OrdinalIgnoreCase))
        && (filters.Count == 0 || (LogicalOR ? filters.Any(f => f.Matches(document)) : filters.All(f => f.Matches(document))));
    }
  }
}
