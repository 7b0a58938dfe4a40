// Stand-in for the devDept.Eyeshot viewport control: a plain control that holds the entities given to it.
// It draws nothing.
using System.Collections.Generic;
using System.Windows.Forms;
using devDept.Eyeshot.Entities;

namespace devDept.Eyeshot
{
    public class EntityList : List<Entity> { }

    public class ViewportLayout : UserControl
    {
        public EntityList Entities { get; } = new EntityList();
    }
}
