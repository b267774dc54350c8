// Stand-in for a CAD drawing as the tag extractor reads it (not the real product): a plain text file,
// one drawing object a line: handle | layer | block | x | y | NAME=value; NAME=value ...
// Lines that start with ';' and blank lines are comments. An object with a TAG attribute is a tagged
// object: its tag is that value and its tag type is its block. Saving writes the objects back in place.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace FenveTor.InnoCielo.Interop.ICTagExtractor
{
  public class Drawing
  {
    public const string TagAttribute = "TAG";

    readonly List<string> lines;

    public string Path { get; private set; }
    public List<DrawingObject> Objects { get; } = new List<DrawingObject>();

    Drawing(string path, List<string> lines)
    {
      Path = path;
      this.lines = lines;
    }

    /// <summary>Reads the drawing; a line that is not an object line makes it unreadable (FormatException).</summary>
    public static Drawing Load(string path)
    {
      var drawing = new Drawing(System.IO.Path.GetFullPath(path), File.ReadAllLines(path).ToList());
      for (var i = 0; i < drawing.lines.Count; i++)
      {
        var line = drawing.lines[i].Trim();
        if (line.Length == 0 || line.StartsWith(";"))
        {
          continue;
        }
        var fields = line.Split('|').Select(f => f.Trim()).ToArray();
        if (fields.Length != 6)
        {
          throw new FormatException("Line " + (i + 1) + " of " + path + " is not a drawing object.");
        }
        var item = new DrawingObject(drawing, i) { Handle = fields[0], Layer = fields[1], Block = fields[2], X = fields[3], Y = fields[4] };
        foreach (var pair in fields[5].Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
        {
          var nameValue = pair.Split(new[] { '=' }, 2);
          item.Attributes[nameValue[0].Trim()] = nameValue.Length > 1 ? nameValue[1].Trim() : string.Empty;
        }
        drawing.Objects.Add(item);
      }
      return drawing;
    }

    public IEnumerable<DrawingObject> TaggedObjects => Objects.Where(o => o.Attributes.ContainsKey(TagAttribute));

    public bool IsReadOnly => (File.GetAttributes(Path) & FileAttributes.ReadOnly) != 0;

    public void Save()
    {
      foreach (var item in Objects)
      {
        lines[item.Line] = string.Join(" | ", item.Handle, item.Layer, item.Block, item.X, item.Y,
          string.Join("; ", item.Attributes.Select(a => a.Key + "=" + a.Value)));
      }
      File.WriteAllLines(Path, lines);
    }
  }

  public class DrawingObject
  {
    internal DrawingObject(Drawing drawing, int line)
    {
      Drawing = drawing;
      Line = line;
    }

    public Drawing Drawing { get; private set; }
    internal int Line { get; private set; }
    public string Handle { get; set; }
    public string Layer { get; set; }
    public string Block { get; set; }
    public string X { get; set; }
    public string Y { get; set; }
    public Dictionary<string, string> Attributes { get; } = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

    public string Tag => Attributes.TryGetValue(Drawing.TagAttribute, out var tag) ? tag : null;
  }
}
