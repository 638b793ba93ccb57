/*
 * Creates and holds the forms shown in the docking panels: input, project, view, printing,
 * validation, result, position and element forms, plus a project explorer. All of them are built
 * once, in the constructor, through InitializeComponent. The public properties only expose the
 * forms; their setters are protected, so only this class or a subclass can swap one.
 */
using System.Windows.Forms;
using SellaVia.Common;
using SellaVia.Data;
using HIT.Contract;
using HIT.Printing;
using HIT.Project;
using HIT.Services;
using HIT.Views;
using HIT.Windows.Controls;
using HIT.Windows.Docking.Controls;
using HIT.Windows.Docking.Properties;

namespace HIT.Windows.Docking.Controllers
{
	public class LayoutController
	{
        /// <summary>
        /// Each field keeps its form for the life of the controller. The graphic forms are the same
        /// objects that the graphic service holds; they are not created here.
        /// </summary>
        private Form m_frmProjectExplorer;
        private Form m_frmInputProject;
        private Form m_frmInputPosition;

        private Form m_frmInputComponent;

        private Form m_frmView2D;

		private Form m_frmViewFem;

		private Form m_frmView3D;

		private Form m_frmViewPrinting;

		private Form m_frmValidation;

		private Form m_frmResults;

		private Form m_frmPositions;

		private Form m_frmElements;

		public LayoutController()
        {
			InitializeComponent();
		}

		public Form ProjectExplorer
		{
            get { return m_frmProjectExplorer; }
            protected set {
                // The check only skips assigning the same reference again; no event or other
                // effect follows in either case.
                if(m_frmProjectExplorer != value) {
                    m_frmProjectExplorer = value;
                }
            }
		}

		public Form InputPosition
		{
			get { return m_frmInputPosition; }
            protected set {
                if(m_frmInputPosition != value) {
                    m_frmInputPosition = value;
                }
            }
        }

        public Form InputComponent
        {
            get { return m_frmInputComponent; }
            protected set {
                if(m_frmInputComponent != value) {
                    m_frmInputComponent = value;
                }
            }
        }

        public Form InputProject
        {
            get { return m_frmInputProject; }
            protected set {
                if(m_frmInputProject != value) {
                    m_frmInputProject = value;
                }
            }

		}

		public Form View2D
		{
			get { return m_frmView2D; }
			protected set {
                if(m_frmView2D != value) {
                    m_frmView2D = value;
                }
            }
		}

		public Form ViewFem
		{
            get { return m_frmViewFem; }
            protected set {
                if(m_frmViewFem != value) {
                    m_frmViewFem = value;
                }
            }
		}

		public Form View3D
		{
			get { return m_frmView3D; }
			protected set {
                if(m_frmView3D != value) {
                    m_frmView3D = value;
                }
            }
		}

		public Form ViewPrinting
		{
			get { return m_frmViewPrinting; }
			protected set {
                if(m_frmViewPrinting != value) {
                    m_frmViewPrinting = value;
                }
            }
		}

		public Form Validation
		{
			get { return m_frmValidation; }
			protected set {
                if(m_frmValidation != value) {
                    m_frmValidation = value;
                }
            }
		}

		public Form Results
		{
			get { return m_frmResults; }
			protected set {
                if(m_frmResults != value) {
                    m_frmResults = value;
                }
            }
		} 

		public Form Positions
		{
			get { return m_frmPositions; }
			protected set {
                if(m_frmPositions != value) {
                    m_frmPositions = value;
                }
            }
		} 

		public Form Elements
		{
			get { return m_frmElements; }
			protected set {
                if(m_frmElements != value) {
                    m_frmElements = value;
                }
            }
		}

        /// <summary>
        /// Runs from the constructor. Because it is virtual, an override runs before the subclass
        /// constructor body has run. The project explorer is created only in FEME mode, so
        /// ProjectExplorer stays null otherwise; when created, it is shown minimized and kept off
        /// the taskbar. The 2D, FEM and 3D forms come from the graphic service, and each is null if
        /// the service's window is not a Form.
        /// </summary>
        protected virtual void InitializeComponent() {
            var graphicsWindows = ApplicationServices.getSingletonService<IGraphicService>().GraphicWindows;

                InputPosition = new frmInput(HitData.GetInstance());

                InputComponent = new frmComponent(HitData.GetInstance());

                InputProject = new frmProject(HitData.GetInstance());

                if(ProgramProperties.ProgramMode == EProgramMode.FEME) {
                    ProjectExplorer = new frmProjectExplorer() {
                        Data = HitData.GetInstance()
                    };

                    var images = new ImageListForm();
                    (ProjectExplorer as frmProjectExplorer).TreeViewImageList = images.ProjectTreeViewImageList;
                    (ProjectExplorer as frmProjectExplorer).ToolBarImageList = images.ProjectToolBarImageList;

                    (ProjectExplorer as frmProjectExplorer).ShowStatusInIcon = true;

                    ProjectExplorer.WindowState = FormWindowState.Minimized;
                    ProjectExplorer.ShowInTaskbar = false;
                    ProjectExplorer.Show();
                }

                View2D = graphicsWindows.GeoWindow as Form;

                ViewFem = graphicsWindows.FEMWindow as Form;

                View3D = graphicsWindows.GeoWindow3D as Form;

                ViewPrinting = new ViewPrinting(ApplicationServices.Instance);

                Validation = new frmInputMessages();

                Results = new frmResults();

                Positions = new frmPositions();

                Elements = new frmElements();
        }
    }
}
