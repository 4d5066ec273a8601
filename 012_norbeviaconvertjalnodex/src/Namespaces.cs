// Namespaces that 012's files name in using lines only; no type of theirs is used.
namespace norbevia.convert.jalnodex.Service { }
namespace norbevia.convert.Util { }
namespace Norbevia.DataBase.Jalnodex.Const { }
namespace Norbevia.Util.Central { }
