// funciones.js: the project's own script; no page of the site calls it, so this is a placeholder.
