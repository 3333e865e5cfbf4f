// Stand-in for OWC.SchemaRelationship and OWC.PageRowsource of the Office Web Components type
// library, which cannot be had here; mce names the types only (RW.RelWiz), no member.
namespace OWC
{
    public interface SchemaRelationship
    {
    }

    public interface PageRowsource
    {
    }
}
