/*
 * Mirrors the ID of an IDesignCodeService's current code in a DesignCode property that raises
 * PropertyChanged when it changes. The constructor copies the current ID and then subscribes to
 * DesignCodeChanged through StrongAttached; each change event re-reads Code.ID.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Windows;
using System.Runtime.CompilerServices;

using FentaVan.Extensions;
using FentaVan.WPF.Controls;
using SellaVia.Common;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Util
{
    class DesignCodeServiceWrapper
        : AbstractViewModel
    {
        static internal readonly PropertyChangedEventArgs m_designCodeArgs = EventExtensions.CreatePropertyChangedArgs<DesignCodeServiceWrapper>(o => o.DesignCode);
        private readonly IDesignCodeService m_service;
        private string m_designCode;
        private bool m_strongAttached;

        public DesignCodeServiceWrapper(IDesignCodeService service)
        {
            m_service = service.ThrowIfNull( "service" );
            // DesignCode is filled before attaching. StrongAttached starts false, so setting it
            // true passes the change check and subscribes once.
            DesignCode = m_service.Code.ID;
            StrongAttached = true;
        }

        /// <summary>
        /// 获取和设置当前的设计规范的ID。
        /// </summary>
        public string DesignCode {
            get { return m_designCode; }
            set {
                // The comparison is ordinal, so an unchanged ID raises no event.
                if ( !string.Equals( m_designCode, value ) ) {
                    m_designCode = value;
                    firePropertyChangedEvent( m_designCodeArgs );
                }
            }
        }

        public bool StrongAttached {
            get { return m_strongAttached; }
            set
            {
                // Only a real change adds or removes the handler, so repeated true values do not
                // subscribe twice. After detaching, DesignCode keeps its last value until a change
                // event arrives while attached again.
                if ( !Equals( m_strongAttached, value ) ) {
                    m_strongAttached = value;
                    if ( m_strongAttached ) {
                        m_service.DesignCodeChanged += OnDesignCodeChanged;
                    } else {
                        m_service.DesignCodeChanged -= OnDesignCodeChanged;
                    }
                }
            }
        }

        private void OnDesignCodeChanged( object sender, EventArgs e ) {
            DesignCode = m_service.Code.ID;
        }
    }
}
