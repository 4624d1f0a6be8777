// Stand-in for jquery.thickbox.js, which no package registry serves; no page of the site calls it.
