/*
 * Declares an empty class with no members, fields or behaviour.
 */
namespace ALDEFEN.CBEEngine.CBESPC
{
    public class OptimisationType
    {

    }

}
