/*
 * Defines a converter whose import and export do nothing, so any lines or objects handed to it are
 * ignored.
 */
#pragma warning disable 0219
using System;
using System.Collections.Generic;
using System.Text;
using norbevia.convert;
using Norbevia.DataBase.Jalnodex;

namespace Norbevia.Convert.Etabs {
public class GridLineConverter : AbsEtabsConverter {
  private bool  bHadWriteHeader = false;
  protected override void ImportData(List<string> arrLine)
  {
  }
  protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
  {
  }
}
}
