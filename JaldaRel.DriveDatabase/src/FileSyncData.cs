// The namespace that FTIgnoredFolder.cs names in its using; nothing in it is used.
namespace JaldaRel.FileSync.Data
{
}
