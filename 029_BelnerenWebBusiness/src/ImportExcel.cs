/*
 * Declares an empty public class in the BelnerenWebBusiness namespace.
 */
namespace BelnerenWebBusiness
{
    public class ImportExcel
    {
    }
}
